Imports System.Resources
Namespace Localize
    Partial Public Class StringRes
        ''' <summary>
        ''' Writes the settings-grid texts for one language into w. Only "de", "gb" and "cz" produce
        ''' entries. There is no Case Else, so any other value of sLanguage adds nothing and raises
        ''' no error. The writer must still be open, because ResXResourceWriter's AddResource throws
        ''' InvalidOperationException once Generate or Close has run. The entries are complete in
        ''' the file only after the caller calls one of those two after this returns. This method
        ''' uses w but never replaces it.
        ''' </summary>
        Private Sub LocalizeThePropertyGrid(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            ' The codes are compared exactly as written: "gb" and "cz", not the culture names "en"
            ' or "cs". Under the default Option Compare Binary the case must match as well, so
            ' "DE" writes nothing.
            Select Case sLanguage
                ' German block. Only this block writes Description_Elementerkennung_LIKE and the
                ' 3-2-1 alignment keys (Category_Ausrichtung down to Zielradius). It writes none
                ' of the Category_Sonstige keys that gb and cz have. A key missing from a block
                ' has no text under that language in the produced file.
                Case "de"
                    ' A key is a plain string, so the dot in "DockableContent_Properties.Title" is
                    ' part of the name, not a level of nesting. Any lookup must use the full name
                    ' including ".Title".
                    w.AddResource("DockableContent_Properties.Title", "Einstellungen")
                    ' The second dotted title key follows the same exact-name rule as the
                    ' Properties title. Each block writes it once, with the texts "VW Toolkit
                    ' Elemente", "VW Toolkit Features" and "Prvky VW Toolkit".
                    w.AddResource("DockableContent_TKFeatures.Title", "VW Toolkit Elemente")
                    'Category CSV generator conditions
                    w.AddResource("CategoryAttribute_ElementtypErkennung", "Firmenspezifische Regeln")
                    ' Displayname_Company and Description_Company follow the heading written just
                    ' above, and that heading's key uses the CategoryAttribute_ prefix, not
                    ' Category_. The method writes both prefixes (CategoryAttribute_Dimension is
                    ' the other CategoryAttribute_ key). A reader therefore has to ask for the
                    ' exact prefix each heading was stored under.
                    w.AddResource("Displayname_Company", "Firma")
                    ' ControlChars.NewLine is a CR LF pair, so this description shows on two
                    ' lines: "Firmenspezifische Regeln für das Einlesen" and then "auswählen". The
                    ' line breaks are placed by hand in each language, and each translation
                    ' chooses its own break points.
                    w.AddResource("Description_Company", "Firmenspezifische Regeln für das Einlesen" & ControlChars.NewLine & "auswählen")
                    ' Everything from here to the closing parenthesis is a single string literal.
                    ' The lines starting with an apostrophe are text inside it, not Visual Basic
                    ' comments. Each doubled quote ("") becomes one quote mark in the stored
                    ' value. The value starts with two line breaks, so it reads as its own
                    ' paragraph when shown after other text, and it ends with one line break. The
                    ' examples cover the Like pattern rules: * matches any run of characters, ?
                    ' one character, # one digit, [A-Z] a range, and [!A-Z] anything outside that
                    ' range. The remark about Option Compare Binary and Text refers to the case
                    ' sensitivity of Like in whatever code evaluates the pattern.
                    w.AddResource("Description_Elementerkennung_LIKE", ControlChars.NewLine & ControlChars.NewLine &
                    "Dim testCheck As Boolean" & ControlChars.NewLine &
                    "' The following statement returns True (does ""F"" satisfy ""F""?)" & ControlChars.NewLine &
                    "testCheck = ""F"" Like ""F""" & ControlChars.NewLine &
                    "' The following statement returns False for Option Compare Binary" & ControlChars.NewLine &
                    "'    and True for Option Compare Text (does ""F"" satisfy ""f""?)" & ControlChars.NewLine &
                    "testCheck = ""F"" Like ""f""" & ControlChars.NewLine &
                    "' The following statement returns False (does ""F"" satisfy ""FFF""?)" & ControlChars.NewLine &
                    "testCheck = ""F"" Like ""FFF""" & ControlChars.NewLine &
                    "' The following statement returns True (does ""aBBBa"" have an ""a"" at the" & ControlChars.NewLine &
                    "'    beginning, an ""a"" at the end, and any number of characters in " & ControlChars.NewLine &
                    "'    between?)" & ControlChars.NewLine &
                    "testCheck = ""aBBBa"" Like ""a*a""" & ControlChars.NewLine &
                    "' The following statement returns True (does ""F"" occur in the set of" & ControlChars.NewLine &
                    "'    characters from ""A"" through ""Z""?)" & ControlChars.NewLine &
                    "testCheck = ""F"" Like ""[A-Z]""" & ControlChars.NewLine &
                    "' The following statement returns False (does ""F"" NOT occur in the " & ControlChars.NewLine &
                    "'    set of characters from ""A"" through ""Z""?)" & ControlChars.NewLine &
                    "testCheck = ""F"" Like ""[!A-Z]""" & ControlChars.NewLine &
                    "' The following statement returns True (does ""a2a"" begin and end with" & ControlChars.NewLine &
                    "'    an ""a"" and have any single-digit number in between?)" & ControlChars.NewLine &
                    "testCheck = ""a2a"" Like ""a#a""" & ControlChars.NewLine &
                    "' The following statement returns True (does ""aM5b"" begin with an ""a""," & ControlChars.NewLine &
                    "'    followed by any character from the set ""L"" through ""P"", followed" & ControlChars.NewLine &
                    "'    by any single-digit number, and end with any character NOT in" & ControlChars.NewLine &
                    "'    the character set ""c"" through ""e""?)" & ControlChars.NewLine &
                    "testCheck = ""aM5b"" Like ""a[L-P]#[!c-e]""" & ControlChars.NewLine &
                    "' The following statement returns True (does ""BAT123khg"" begin with a" & ControlChars.NewLine &
                    "'    ""B"", followed by any single character, followed by a ""T"", and end" & ControlChars.NewLine &
                    "'    with zero or more characters of any type?)" & ControlChars.NewLine &
                    "testCheck = ""BAT123khg"" Like ""B?T*""" & ControlChars.NewLine &
                    "' The following statement returns False (does ""CAT123khg""?) begin with" & ControlChars.NewLine &
                    "'    a ""B"", followed by any single character, followed by a ""T"", and" & ControlChars.NewLine &
                    "'    end with zero or more characters of any type?)" & ControlChars.NewLine &
                    "testCheck = ""CAT123khg"" Like ""B?T*""" & ControlChars.NewLine)
                    'Cagetory Einstellungen
                    w.AddResource("Displayname_ImportSettings", "Einstellungen")
                    'Category write options
                    w.AddResource("DisplayName_WriteVWToolkitFeatures", "Schreibe ESF")
                    'Category options
                    w.AddResource("Category_Standardpart", "Normteile")
                    ' Here the Description entry comes before its Displayname. The order of
                    ' AddResource calls only sets the order of entries in the file and has no
                    ' effect on lookup by name.
                    w.AddResource("Description_IsLoadStandardpartFromVWMPFolder", "Normteildatei aus VWMP Ordner in PC-DMIS verwenden")
                    ' All three blocks write this pair description first, then display name.
                    ' Comparing the blocks line by line therefore lines them up without
                    ' reordering.
                    w.AddResource("Displayname_IsLoadStandardpartFromVWMPFolder", "Aus VWMP Ordner")
                    'Category for the IXVIVANIpp export
                    w.AddResource("Category_ExportIXVIVANIpp", "Export IXVIVANIpp")
                    ' Category_ExportIXVIVANIpp has the same text, "Export IXVIVANIpp", in every
                    ' block. Its setting pair is also written description first in all three
                    ' languages.
                    w.AddResource("Description_IsShowMissingFeatures", "Fehlende Elemente in der Messroutine beim Export nach BWMIpp anzeigen")
                    w.AddResource("Displayname_IsShowMissingFeatures", "Zeige fehlende Elemente")
                    'Category others
                    w.AddResource("Category_Others", "Sonstige")
                    ' Throughout the Category_Others group, in every block, each Description_
                    ' entry is written before its Displayname_. The group runs from
                    ' Category_Others to Displayname_IsEnableEvents and covers nine settings.
                    w.AddResource("Description_SearchOnComments", "Zeigt die Steuerelemente zum Suchen nach Kommentaren an")
                    w.AddResource("Displayname_SearchOnComments", "Nach Kommentaren suchen")
                    ' The call runs over two source lines because a line ending in & continues
                    ' onto the next without an underscore. The stored value is one string:
                    ' "Anzeigen der Filter", a CR LF, then "für die Bit des Layer".
                    w.AddResource("Description_IsBitOnLayerFilterEnabled", "Anzeigen der Filter" & ControlChars.NewLine &
                    "für die Bit des Layer")
                    w.AddResource("Displayname_IsBitOnLayerFilterEnabled", "Aktiviere Layerbit Filter")
                    w.AddResource("Description_IsAutoLoadCSV", "Letzte CSV-Datei beim Start" & ControlChars.NewLine &
                    "automatisch einlesen")
                    ' Displayname_IsAutoLoadCSV has the same text, "CSV Auto Import", in all three
                    ' blocks. Only the matching description is translated.
                    w.AddResource("Displayname_IsAutoLoadCSV", "CSV Auto Import")
                    w.AddResource("Description_IsAutoLoadMR", "Messprogramm beim Start" & ControlChars.NewLine &
                    "automatisch einlesen")
                    ' Displayname_IsAutoLoadMR likewise stays "MR Auto Import" in every block.
                    w.AddResource("Displayname_IsAutoLoadMR", "MR Auto Import")
                    ' This value is a single line with no CR LF, unlike most descriptions around
                    ' it in this group. The gb and cz texts for the key are also single lines.
                    w.AddResource("Description_IsAttachedPPVisible", "Schaltet die Sichbarkeit angehängter Programme")
                    w.AddResource("Displayname_IsAttachedPPVisible", "Angehängte Programme")
                    ' The value is stored as two lines, split after "PO Punkte". The German
                    ' description says "Relativbezug", and the word RMEAS appears only in the
                    ' display name below.
                    w.AddResource("Description_IsAutoCreateRMEASFeatures", "Anzeige des Dialoges wenn PO Punkte" & ControlChars.NewLine &
                    "mit Relativbezug ins Messprogramm hinzugefügt werden")
                    ' RMEAS is kept as written in every block's display name for this setting. It
                    ' appears the same way in the WriteRMEASReferences keys further down.
                    w.AddResource("Displayname_IsAutoCreateRMEASFeatures", "Zeige RMEAS Dialog")
                    ' The value is two lines, split after "Koordinate". The gb text breaks after
                    ' "coordinate", at the same point in the sentence.
                    w.AddResource("Description_IsShowXYZCoordColumn", "Anzeige der X, Y und Z Koordinate" & ControlChars.NewLine &
                    "in zusätzlichen Spalten im Datagrid")
                    w.AddResource("Displayname_IsShowXYZCoordColumn", "Zeige XYZ")
                    ' The second line names the type IPEGroup verbatim. The gb and cz texts do the
                    ' same, so that word is never translated.
                    w.AddResource("Description_IsShowIPEGroups", "Anzeige der IPE Elemente" & ControlChars.NewLine &
                    "vom Typ IPEGroup")
                    w.AddResource("Displayname_IsShowIPEGroups", "Zeige IPE Groups")
                    ' The first line ends with "für " before the CR LF, so the stored value keeps
                    ' a trailing space at the end of that line. The gb and cz texts for this key
                    ' end their first line with no space.
                    w.AddResource("Description_IsEnableEvents", "Aktivieren des OnAddObject Ereignisses für " & ControlChars.NewLine &
                    "das Einsammeln der PO-Punkte die als Relativbezug benötigt werden")
                    ' The event name OnAddObject appears unchanged in the display name of every
                    ' block: "Ereignis OnAddObject", "Event OnAddObject" and "Událost
                    ' OnAddObject".
                    w.AddResource("Displayname_IsEnableEvents", "Ereignis OnAddObject")
                    'Category Write Options
                    w.AddResource("Category_WriteOptions", "Messprogramm schreiben")
                    ' Category_Elemente is written right after Category_WriteOptions, with no
                    ' setting between them, in every block. The two heading keys are independent
                    ' entries with their own texts.
                    w.AddResource("Category_Elemente", "Elemente")
                    'Category write elements
                    w.AddResource("Displayname_WriteGroups", "Schreibe Gruppen")
                    ' From Displayname_WriteGroups to Description_IsRTInApproachDirection the
                    ' order flips: each Displayname_ comes before its Description_. All three
                    ' blocks keep this order for the group.
                    w.AddResource("Description_WriteGroups", "Die Elemente werden gruppiert")
                    w.AddResource("Displayname_WriteStructurLabels", "Schreibe Sprungmarken")
                    w.AddResource("Description_WriteStructurLabels", "Die Elemente werden mit Sprungmarken strukturiert")
                    w.AddResource("Displayname_WritePCDAutoFeature", "Schreibe AutoElement")
                    ' The German text names PC-DMIS here, while the gb and cz texts for the same
                    ' key say PCD. Each block's literal is separate, so a wording change in one
                    ' language does not reach the others.
                    w.AddResource("Description_WritePCDAutoFeature", "Schreibt ein PC-DMIS AutoElement ins Messprogramm wenn dies möglich ist")
                    w.AddResource("Displayname_IPDFile", "IPD Datei")
                    w.AddResource("Description_IPDFile", "Die Technologiedatei mit den Standard-Elementeigenschaften")
                    ' Displayname_PCDVisible names PC-DMIS in every block: "PC-DMIS sichtbar",
                    ' "PC-DMIS visible" and "PC-DMIS viditelný".
                    w.AddResource("Displayname_PCDVisible", "PC-DMIS sichtbar")
                    ' The value is two lines, split after "Schreibens". The slash in
                    ' "sichtbar/unsichtbar" is literal text on the second line. The gb and cz
                    ' texts also put the visible/invisible pair on a line of its own.
                    w.AddResource("Description_PCDVisible", "Schaltet PC-DMIS während des Schreibens" & ControlChars.NewLine &
                    "sichtbar/unsichtbar")
                    ' The German display name and description both use "Taster". gb calls these
                    ' tip commands, and cz adds "(TIP)" to its display name.
                    w.AddResource("Displayname_AddTips", "Schreibe Taster")
                    w.AddResource("Description_AddTips", "Schreibe Taster aus Elementvektor")
                    ' Description_PointTyp names PC-DMIS in all three languages, so the product
                    ' name stays fixed inside each translated sentence.
                    w.AddResource("Displayname_PointTyp", "Punkttyp")
                    w.AddResource("Description_PointTyp", "Festlegen des Punkttyps in PC-DMIS")
                    ' The abbreviation RT stays untranslated at the start of this display name in
                    ' all three languages.
                    w.AddResource("Displayname_IsRTInApproachDirection", "RT in Antastrichtung")
                    w.AddResource("Description_IsRTInApproachDirection", "Festlegen der Regel für den Reportvektor")
                    'Category Alignment
                    w.AddResource("Category_Alignment", "Ausrichtung")
                    ' All three blocks write Category_Alignment. It is a separate key from
                    ' Category_Ausrichtung further down, although both German texts contain
                    ' "Ausrichtung".
                    w.AddResource("Displayname_RPSAdjustment", "RPS Elemente")
                    w.AddResource("Description_RPSAdjustment", "RPS Elemente während der Ausrichtung justieren")
                    'Category Einstellpunkte
                    w.AddResource("Category_Einstellpunkte", "Einstellpunkte")
                    ' No Displayname_ or Description_ key in this method shares the Einstellen
                    ' suffix. Category_Einstellen is written only as a heading text, in each
                    ' block.
                    w.AddResource("Category_Einstellen", "Einstellen")
                    ' Displayname_Einstellpunkte repeats its category's text in every block:
                    ' "Einstellpunkte", "Fixturing points" and "Nastavovací body".
                    w.AddResource("Displayname_Einstellpunkte", "Einstellpunkte")
                    w.AddResource("Description_Einstellpunkte", "Die Art der Justage der Einstellpunkte festlegen")
                    w.AddResource("Displayname_IsFullScreenComment", "Vollbildkommentar")
                    w.AddResource("Description_IsFullScreenComment", "Die Art des Kommentars der Einstellpunkte festlegen")
                    'Category Suchlauf
                    w.AddResource("Displayname_Suchlauf", "Loch Suchlauf")
                    w.AddResource("Description_Suchlauf", "Art des Suchlaufes festlegen")
                    w.AddResource("Displayname_SuchlaufKriterium", "Loch Suchlaufkriterium")
                    w.AddResource("Description_SuchlaufKriterium", "Kriterium für Loch Suchlauf festlegen")
                    w.AddResource("Displayname_SuchlauftiefeModus", "Suchlauftiefe bei")
                    w.AddResource("Description_SuchlauftiefeModus", "Modus der Loch Suchlauftiefe festlegen")
                    w.AddResource("Displayname_LangesLochAusrichten", "Langes Loch ausrichten")
                    ' Like every description in the search group, this value is one line with no
                    ' CR LF, in all three blocks.
                    w.AddResource("Description_LangesLochAusrichten", "Optionale Ausrichtung für alle langen Lochungen")
                    ' Displayname_Suchlauftiefe and Displayname_Elementtiefe are written back to
                    ' back, and the description that follows belongs to Suchlauftiefe. No block
                    ' writes a Description_Elementtiefe, so a file made by this method has no
                    ' entry of that name.
                    w.AddResource("Displayname_Suchlauftiefe", "Suchtiefe")
                    w.AddResource("Displayname_Elementtiefe", "Elementtiefe")
                    w.AddResource("Description_Suchlauftiefe", "Loch Suchlauftiefe festlegen")
                    'Insert at
                    w.AddResource("Displayname_InsertAtMode", "Einfügen bei")
                    ' Shows as four lines: a heading ending in a colon and a space, then one line
                    ' per insert mode, each starting with "- ". All three languages list the modes
                    ' in the same order, and that order should be kept when one of them is edited.
                    w.AddResource("Description_InsertAtMode", "Die Einfügeposition im Messprogramm festlegen: " & ControlChars.NewLine &
                    "- bei aktueller Cursorposition" & ControlChars.NewLine &
                    "- oberhalb ausgewählter ID" & ControlChars.NewLine &
                    "- am Programmende")
                    ' The key prefixes are mixed: DisplayName_ here and on a few other keys,
                    ' Displayname_ on most. ResourceManager lookups are case-sensitive unless
                    ' IgnoreCase is set. Each key must therefore keep the exact casing its reader
                    ' asks for, and making the prefixes uniform would change the keys.
                    w.AddResource("DisplayName_AutoAssignArms", "Arm zuweisen")
                    ' Description_AutoAssignArms mentions the Y coordinate in all three blocks.
                    ' The sign rule for arm 2 appears only in Description_ZweiarmProgrammJaNein,
                    ' which the German block does not write.
                    w.AddResource("Description_AutoAssignArms", "Armumbebung über Y-Koordinate zuweisen")
                    ' The IsSchreibenFromEventSelected pair uses the Displayname_ prefix, while
                    ' the keys on either side use DisplayName_. Each name must stay exactly as
                    ' written here.
                    w.AddResource("Displayname_IsSchreibenFromEventSelected", "Direktes Schreiben")
                    w.AddResource("Description_IsSchreibenFromEventSelected", "Direktes Schreiben des Zielelements")
                    ' VW-Norm keeps its hyphen in every language's display name: "Schritte nach
                    ' VW-Norm", "Steps from VW-Norm" and "Kroky dle VW-Normy".
                    w.AddResource("DisplayName_IsVWNormSchritteSchreiben", "Schritte nach VW-Norm")
                    w.AddResource("Description_IsVWNormSchritteSchreiben", "Die Schritte aus der aktuellen VW-Norm werden als Kommentar ins Messprogramm schreiben")
                    'Category Dimensions
                    w.AddResource("Category_Dimensions", "Merkmale")
                    ' Unlike the dimension keys that follow, this pair is written only once per
                    ' block.
                    w.AddResource("Displayname_IsXYZOutputUnconditioned", "Immer XYZ ausgeben")
                    w.AddResource("Description_IsXYZOutputUnconditioned", "Die X,Y und Z Achse für jedes Element ausgeben")
                    ' Description_DimensionTolerance, both DimensionAxisForSurfaceVector keys and
                    ' both CreateDimensions keys are written a second time under the Merkmale
                    ' category further down. Displayname_DimensionTolerance is written only in
                    ' that later group within this block. A change to any of these texts has to be
                    ' made in both places, or the file ends up with two entries of one name and
                    ' different text.
                    w.AddResource("Description_DimensionTolerance", "Legt die Toleranz für die Merkmale fest die im Messprogramm verwendet werden")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Vektorabweichung")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Auswählen der Merkmalsachse zum protokollieren der Vektorabweichung")
                    w.AddResource("Displayname_CreateDimensions", "Merkmal erstellen")
                    w.AddResource("Description_CreateDimensions", "Auswählen ob Merkmale in die IP-Datei geschrieben werden")
                    'OutputCase
                    w.AddResource("Displayname_OutputCase", "Ausgabe nach")
                    ' Each block writes OutputCase once, between its two sets of dimension keys.
                    w.AddResource("Description_OutputCase", "Steuert die Ausgabe der Merkmale")
                    'Category Search Features
                    w.AddResource("Category_SearchFeatures", "Suche Element")
                    'Category Insert Before ID
                    w.AddResource("DisplayName_InsertAtLabel", "Einfügen vor ID")
                    ' The description speaks of choosing a command ID to insert before. All three
                    ' display names for this key include "ID".
                    w.AddResource("Description_InsertAtLabel", "ID eines Befehls im Messprogramm auswählen vor dem eingefügt wird")
                    ' The German and gb display texts keep "Like" as the operator name. The cz
                    ' display text renders it as "jako" and its description as "Podobné".
                    w.AddResource("DisplayName_SearchLikeString", "Suche nach (Like)")
                    w.AddResource("Description_SearchLikeString", "Elemente mittels des Like-Operators selektieren")
                    'Reset counters
                    w.AddResource("DisplayName_ResetCounters", "Zähler zurücksetzten")
                    'Description of Reset counters
                    w.AddResource("Description_ResetCounters", "Zurücksetzten der internen Elementzähler")
                    'CoordinateSystem
                    w.AddResource("DisplayName_Koordinatensystem", "Koordinatensystem")
                    ' Both Koordinatensystem keys use the DisplayName_ prefix for the display name
                    ' and Description_ for the description.
                    w.AddResource("Description_Koordinatensystem", "Koordinatensystem für die Messungen am Element auswählen")
                    'WriteRMEASReferences
                    w.AddResource("DisplayName_WriteRMEASReferences", "RMEAS schreiben")
                    ' Every block ends this description with "(DEBUG)" as part of the stored text.
                    w.AddResource("Description_WriteRMEASReferences", "RMEAS-Referenzen schreiben (DEBUG)")
                    'Available TKFeatures
                    w.AddResource("Category_AvailableTKFeatures", "Vorhandene ESF Elemente")
                    'CSV Export
                    w.AddResource("Category_CSVExport", "CSV Export")
                    ' The IsRemoveMPCommentDuringCSVExport display key uses DisplayName_.
                    ' Category_CSVExport reads "CSV Export" in all three blocks.
                    w.AddResource("DisplayName_IsRemoveMPCommentDuringCSVExport", "MP Kommentar entfernen")
                    w.AddResource("Description_IsRemoveMPCommentDuringCSVExport", "Entfernt den MP Kommentar beim CSV Export")
                    'Category ChangeManagement
                    w.AddResource("Category_Änderungsmanager", "Änderungsmanager")
                    ' These key names contain a second underscore. The part after it (Comments,
                    ' Alignments) belongs to the name and must be matched exactly.
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Comments", "Kommentare")
                    ' In each language the Comments and Alignments descriptions differ only in
                    ' their last word, for example "für Kommentare" and "für Ausrichtungen".
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Comments", "Aktiviert/deaktiviert das Änderungsmanagement für Kommentare")
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Alignments", "Ausrichtungen")
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Alignments", "Aktiviert/deaktiviert das Änderungsmanagement für Ausrichtungen")
                    ' The five Threshold keys come as Displayname/Description pairs with the same
                    ' names in all three blocks.
                    w.AddResource("Displayname_Threshold_XYZ", "Grenzwert XYZ")
                    w.AddResource("Description_Threshold_XYZ", "Festlegen des Grenzwerts für die XYZ Werte")
                    w.AddResource("Displayname_Threshold_IJK", "Grenzwert IJK")
                    w.AddResource("Description_Threshold_IJK", "Festlegen des Grenzwerts für die IJK Werte")
                    w.AddResource("Displayname_Threshold_TOL", "Grenzwert Toleranzen")
                    w.AddResource("Description_Threshold_TOL", "Festlegen des Grenzwerts für die Toleranzwerte")
                    w.AddResource("Displayname_Threshold_VAR", "Grenzwert Sonstige")
                    ' Description_Threshold_VAR names Var1, Var2 and Thickness in every block. The
                    ' cz block translates only Thickness ("Tloušťka").
                    w.AddResource("Description_Threshold_VAR", "Festlegen des Grenzwerts für Var1, Var2, Thickness")
                    w.AddResource("Displayname_Threshold_Mappen", "Grenzwert Mappen")
                    w.AddResource("Description_Threshold_Mappen", "Festlegen des Grenzwerts für das Mappen der Elemente")
                    'Category Audiplan_PPP_Misc
                    w.AddResource("Category_Ausrichtung", "3-2-1 Ausrichtung")
                    ' Category_Ausrichtung and Displayname_AusrichtungJaNein share the text "3-2-1
                    ' Ausrichtung". The description key drops the JaNein suffix, so the pair is
                    ' Displayname_AusrichtungJaNein with Description_Ausrichtung.
                    w.AddResource("Displayname_AusrichtungJaNein", "3-2-1 Ausrichtung")
                    ' 'True' is in single quotes, which need no doubling inside the double-quoted
                    ' literal. Only double quotes would have to be written as "".
                    w.AddResource("Description_Ausrichtung", "Mit 'True' wird eine 3-2-1 CSV konforme Ausrichtung erstellt")
                    w.AddResource("Displayname_RPSKennung", "RPS Kennung")
                    ' Two line breaks split this text into two paragraphs. It ends with
                    ' "Beispiele:" but contains no examples itself. The Like pattern examples are
                    ' stored separately under Description_Elementerkennung_LIKE, which only this
                    ' block writes.
                    w.AddResource("Description_RPSKennung", "Diese Kennung in Zeile T1 kennzeichnet die RPS Elemente der INS-Datei." & ControlChars.NewLine & ControlChars.NewLine &
                    "Gesucht wird mittels des 'Like' Operators. Beispiele:")
                    ' The display text is the English word "AxisLetter" even in the German block,
                    ' and the description uses the same word.
                    w.AddResource("Displayname_NameAusrichtung", "AxisLetter")
                    w.AddResource("Description_NameAusrichtung", "Das ist der AxisLetter der 3-2-1 CSV Ausrichtung im Messprogramm")
                    ' AnzahlDerIterationen, Toleranz and Zielradius are the three settings whose
                    ' descriptions end with "für die 3-2-1 CSV Ausrichtung im Messprogramm fest".
                    w.AddResource("Displayname_AnzahlDerIterationen", "Wiederholschleifen")
                    w.AddResource("Description_AnzahlDerIterationen", "Legt die maximale Anzahl der Wiederholschleifen für die 3-2-1 CSV Ausrichtung im Messprogramm fest")
                    ' Displayname_Toleranz is a different key from Displayname_DimensionTolerance
                    ' below, although the German block gives both the text "Toleranz".
                    w.AddResource("Displayname_Toleranz", "Toleranz")
                    w.AddResource("Description_Toleranz", "Legt die Toleranz als Abbruchkriterium für die 3-2-1 CSV Ausrichtung im Messprogramm fest")
                    ' Zielradius is written description first, unlike the Toleranz and
                    ' AnzahlDerIterationen pairs just above it.
                    w.AddResource("Description_Zielradius", "Legt den Zielradius als Abbruchkriterium für die 3-2-1 CSV Ausrichtung im Messprogramm fest")
                    w.AddResource("Displayname_Zielradius", "Zielradius")
                    ' All three blocks write Category_Bereich and the StampingCarBody pair, unlike
                    ' the 3-2-1 keys just before them.
                    w.AddResource("Category_Bereich", "Für Bereich")
                    w.AddResource("Displayname_StampingCarBody", "Einsatzbereich")
                    w.AddResource("Description_StampingCarBody", "Legt den Bereich fest in dem das Messprogramm verwendet wird")
                    ' These two keys have no Category_, Displayname_ or Description_ prefix. All
                    ' three blocks write them under these same bare names.
                    w.AddResource("Stamping", "Presswerk")
                    ' BodyConstruction reads "Produktion" here but "Carbody Construction" in both
                    ' gb and cz.
                    w.AddResource("BodyConstruction", "Produktion")
                    'Category Merkmale
                    w.AddResource("CategoryAttribute_Dimension", "Merkmale")
                    ' This is the second write of the dimension keys within the German block. Its
                    ' texts currently match the first copies above, and any edit has to keep the
                    ' two copies in step.
                    w.AddResource("Displayname_DimensionTolerance", "Toleranz")
                    w.AddResource("Description_DimensionTolerance", "Legt die Toleranz für die Merkmale fest die im Messprogramm verwendet werden")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Vektorabweichung")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Auswählen der Merkmalsachse zum protokollieren der Vektorabweichung")
                    w.AddResource("Displayname_CreateDimensions", "Merkmal erstellen")
                    w.AddResource("Description_CreateDimensions", "Auswählen ob Merkmale in die IP-Datei geschrieben werden")
                    'Category Status Test
                    w.AddResource("PropertiesStatusTest_Wert", "Wert:")
                    ' Both status test values end with a colon in every block ("Wert:"/"Vorher:",
                    ' "Value:"/"Previous:", "Hodnota:"/"Předchozí:"), so the colon is part of the
                    ' stored text and not something a reader appends.
                    w.AddResource("PropertiesStatusTest_Vorher", "Vorher:")
                    'Category Match ESF with CAD
                    w.AddResource("Category_ESFMatchCAD", "Abgleich mit CAD")
                    ' The four ESF-to-CAD pairs are written display name first in every block.
                    w.AddResource("Displayname_NumberOfHits", "Punkteanzahl")
                    w.AddResource("Description_NumberOfHits", "Anzahl der Punkte mit dem die CAD untersucht wird")
                    ' The unit "(mm)" is part of the display text in every block.
                    w.AddResource("Displayname_MaxSearchLength", "Suchbereich (mm)")
                    w.AddResource("Description_MaxSearchLength", "Der maximale Suchbereich in dem das ESF am CAD gesucht wird")
                    w.AddResource("Displayname_MaxDistanceESFToCAD", "Grenzwert Update")
                    w.AddResource("Description_MaxDistanceESFToCAD", "Der maximale zulässige Grenzwert zwischen ESF und CAD")
                    w.AddResource("Displayname_OpenESFDialog", "Öffne ESF Dialog")
                    w.AddResource("Description_OpenESFDialog", "Den ESF Dialog zum Lesen öffnen")
                    'Category Probe file
                    w.AddResource("Category_ProbeFile", "Tasterdatei")
                    ' Displayname_ProbeFile is just "Name" in all three blocks. The probe-file
                    ' context comes only from Category_ProbeFile.
                    w.AddResource("Displayname_ProbeFile", "Name")
                    w.AddResource("Description_ProbeFile", "Name der im Messprogramm verwendeten Tasterdatei")
                    'Category MultiThreading (BG)
                    w.AddResource("Category_MultiThreading", "Multithreading")
                    ' Category_MultiThreading and its two settings close every block, so they are
                    ' the last entries this method adds for any language.
                    w.AddResource("Displayname_EnableMultiThreading", "Benutze multithreading")
                    ' String.Format is called with no arguments, so the text comes back unchanged.
                    ' A brace added to this text would be read as a format item and raise
                    ' FormatException. Write a literal brace as {{ or }}.
                    w.AddResource("Description_EnableMultiThreading", String.Format("Multithreading für die Anwendung aktivieren. Damit arbeitet die Anwendung in einigen Bereichen schneller."))
                    w.AddResource("Displayname_NumberOfThreads", "Anzahl der Threads")
                    w.AddResource("Description_NumberOfThreads", "Die Anzahl der gleichzeitigen Threads.")
                ' English block. It has the same key set as the Czech block, not the German one.
                ' It writes no Description_Elementerkennung_LIKE and none of the 3-2-1 alignment
                ' keys.
                Case "gb"
                    ' gb uses "Settings" for both this title and Displayname_ImportSettings below,
                    ' just as de uses "Einstellungen" for both.
                    w.AddResource("DockableContent_Properties.Title", "Settings")
                    w.AddResource("DockableContent_TKFeatures.Title", "VW Toolkit Features")
                    'Category CSV generator conditions
                    w.AddResource("CategoryAttribute_ElementtypErkennung", "Customer specific rules")
                    w.AddResource("Displayname_Company", "Company")
                    ' The first line ends with a space before the CR LF ("for the "), and "import"
                    ' stands alone on the second line. The cz text does the same with "pro ".
                    w.AddResource("Description_Company", "Select customer specific rules for the " & ControlChars.NewLine &
                    "import")
                    'Cagetory Einstellungen
                    w.AddResource("Displayname_ImportSettings", "Settings")
                    'Category write options
                    w.AddResource("DisplayName_WriteVWToolkitFeatures", "Write ESF")
                    'Category options
                    w.AddResource("Category_Standardpart", "Standartpart")
                    w.AddResource("Description_IsLoadStandardpartFromVWMPFolder", "Use standardpart file from VWMP folder in PC-DMIS")
                    w.AddResource("Displayname_IsLoadStandardpartFromVWMPFolder", "From VWMP folder")
                    'Category for the IXVIVANIpp export
                    w.AddResource("Category_ExportIXVIVANIpp", "Export IXVIVANIpp")
                    w.AddResource("Description_IsShowMissingFeatures", "Show the missing features in the measurement routine during the export to IXVIVANIpp")
                    w.AddResource("Displayname_IsShowMissingFeatures", "Show missing features")
                    'Category others
                    w.AddResource("Category_Others", "Others")
                    w.AddResource("Description_SearchOnComments", "Shows the controls to search on comments")
                    w.AddResource("Displayname_SearchOnComments", "Search on comments")
                    w.AddResource("Description_IsBitOnLayerFilterEnabled", "Show the filter" & ControlChars.NewLine &
                    "on the bits of the layer")
                    w.AddResource("Displayname_IsBitOnLayerFilterEnabled", "Enable layer bit filter")
                    ' The value is two lines, "Last CSV file imports" and "at launch". The MR
                    ' auto-load description below uses the same "at launch" second line.
                    w.AddResource("Description_IsAutoLoadCSV", "Last CSV file imports" & ControlChars.NewLine &
                    "at launch")
                    w.AddResource("Displayname_IsAutoLoadCSV", "CSV Auto Import")
                    w.AddResource("Description_IsAutoLoadMR", "Measurement routine imports" & ControlChars.NewLine &
                    "at launch")
                    w.AddResource("Displayname_IsAutoLoadMR", "MR Auto Import")
                    ' The value is one line with no CR LF, as in de and cz.
                    w.AddResource("Description_IsAttachedPPVisible", "Toggles the visibility of the attached measurement routines")
                    w.AddResource("Displayname_IsAttachedPPVisible", "Attached programs")
                    ' The second line begins with "with RMEAS reference", so the gb description
                    ' names RMEAS where the German one says "Relativbezug".
                    w.AddResource("Description_IsAutoCreateRMEASFeatures", "Shows the dialog when PO points" & ControlChars.NewLine &
                    "with RMEAS reference gets added to the part program")
                    w.AddResource("Displayname_IsAutoCreateRMEASFeatures", "Show RMEAS dialog")
                    w.AddResource("Description_IsShowXYZCoordColumn", "Show the X,Y and Z coordinate" & ControlChars.NewLine &
                    "in additional columns on the datagrid")
                    w.AddResource("Displayname_IsShowXYZCoordColumn", "Show XYZ")
                    w.AddResource("Description_IsShowIPEGroups", "Show IPE features" & ControlChars.NewLine &
                    "of type IPEGroup")
                    w.AddResource("Displayname_IsShowIPEGroups", "Show IPE Groups")
                    w.AddResource("Description_IsEnableEvents", "Enable the OnAddObject Event to collect" & ControlChars.NewLine &
                    "PO points that are references as RMEAS features")
                    w.AddResource("Displayname_IsEnableEvents", "Event OnAddObject")
                    'Category Write Options
                    w.AddResource("Category_WriteOptions", "Write Options")
                    ' Category_Elemente is "Feature" in the singular, while
                    ' Category_SearchFeatures below is "Search Feature".
                    w.AddResource("Category_Elemente", "Feature")
                    'Category write elements
                    w.AddResource("Displayname_WriteGroups", "Write Groups")
                    w.AddResource("Description_WriteGroups", "The commands gets grouped")
                    w.AddResource("Displayname_WriteStructurLabels", "Write labels")
                    w.AddResource("Description_WriteStructurLabels", "The features will be structured with labels")
                    w.AddResource("Displayname_WritePCDAutoFeature", "Write auto feature")
                    w.AddResource("Description_WritePCDAutoFeature", "Write a PCD auto feature to the measurement routine if this is possible")
                    w.AddResource("Displayname_IPDFile", "IPD file")
                    w.AddResource("Description_IPDFile", "The IPD technology file with the default feature properties")
                    w.AddResource("Displayname_PCDVisible", "PC-DMIS visible")
                    w.AddResource("Description_PCDVisible", "Switches PC-DMIS during the writing" & ControlChars.NewLine &
                    "visible/invisible")
                    ' The display name and description both speak of tip commands.
                    ' Displayname_TasterEinfügenJaNein further down uses "Create Tip commands".
                    w.AddResource("Displayname_AddTips", "Write Tip commands")
                    w.AddResource("Description_AddTips", "Write tips commands from feature vector")
                    w.AddResource("Displayname_PointTyp", "Point type")
                    w.AddResource("Description_PointTyp", "Select the point type in PC-DMIS")
                    w.AddResource("Displayname_IsRTInApproachDirection", "RT in approach direction")
                    w.AddResource("Description_IsRTInApproachDirection", "Select the rule for the report vector")
                    'Category Alignment
                    w.AddResource("Category_Alignment", "Alignment")
                    w.AddResource("Displayname_RPSAdjustment", "RPS features")
                    w.AddResource("Description_RPSAdjustment", "Adjust RPS features during the alignment")
                    'Category Einstellpunkte
                    w.AddResource("Category_Einstellpunkte", "Fixturing points")
                    w.AddResource("Category_Einstellen", "Adjustment")
                    w.AddResource("Displayname_Einstellpunkte", "Fixturing points")
                    w.AddResource("Description_Einstellpunkte", "Select the fixturing adjustment type")
                    w.AddResource("Displayname_IsFullScreenComment", "Full screen comment")
                    w.AddResource("Description_IsFullScreenComment", "Select the fixturing adjustment comment type")
                    'Category Suchlauf
                    w.AddResource("Displayname_Suchlauf", "Search hole")
                    w.AddResource("Description_Suchlauf", "Select the search hole type")
                    w.AddResource("Displayname_SuchlaufKriterium", "Search hole criteria")
                    w.AddResource("Description_SuchlaufKriterium", "Selects the search hole criteria")
                    w.AddResource("Displayname_SuchlauftiefeModus", "Search depth at")
                    w.AddResource("Description_SuchlauftiefeModus", "Select the hole search depth mode")
                    w.AddResource("Displayname_LangesLochAusrichten", "Long hole alignment")
                    w.AddResource("Description_LangesLochAusrichten", "Optional alignment for all long holes")
                    w.AddResource("Displayname_Suchlauftiefe", "Search depth")
                    w.AddResource("Displayname_Elementtiefe", "Feature depth")
                    w.AddResource("Description_Suchlauftiefe", "Select the hole search depth")
                    'Insert at
                    w.AddResource("Displayname_InsertAtMode", "Insert at")
                    w.AddResource("Description_InsertAtMode", "Select the insert location in the measurement routine: " & ControlChars.NewLine &
                    "- below current cursor position" & ControlChars.NewLine &
                    "- above selected ID" & ControlChars.NewLine &
                    "- at the end of the measurement routine")
                    ' This block keeps the same DisplayName_/Displayname_ mix as de for the arm,
                    ' direct-writing and VW-Norm keys.
                    w.AddResource("DisplayName_AutoAssignArms", "Assign Arm")
                    w.AddResource("Description_AutoAssignArms", "Use Y-coordinate to assign the arm environment")
                    w.AddResource("Displayname_IsSchreibenFromEventSelected", "Direct writing")
                    w.AddResource("Description_IsSchreibenFromEventSelected", "Direct writing of the target feature")
                    w.AddResource("DisplayName_IsVWNormSchritteSchreiben", "Steps from VW-Norm")
                    w.AddResource("Description_IsVWNormSchritteSchreiben", "The steps from the recent valid VW-Norm will be written as Comments to the measurement routine")
                    'Category Dimensions
                    w.AddResource("Category_Dimensions", "Dimensions")
                    w.AddResource("Displayname_IsXYZOutputUnconditioned", "Always report XYZ")
                    w.AddResource("Description_IsXYZOutputUnconditioned", "Always report the X,Y und Z axis for each feature")
                    ' These dimension keys are written again under the Dimension category below.
                    ' The second Description_CreateDimensions has different wording from this one,
                    ' so the file holds two entries of that name with different text. Change both
                    ' copies together.
                    w.AddResource("Displayname_DimensionTolerance", "Tolerance")
                    w.AddResource("Description_DimensionTolerance", "Defines the tolerance for the dimensione that are used in the part program")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Vector deviation")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Select the dimension axis used in the dimension command to report the vector deviation")
                    w.AddResource("Displayname_CreateDimensions", "Create dimensions")
                    w.AddResource("Description_CreateDimensions", "Select whether or not dimensions will be written to the IP file")
                    'OutputCase
                    w.AddResource("Displayname_OutputCase", "Output to")
                    w.AddResource("Description_OutputCase", "Controls the output of the dimensions")
                    'Category Search Features
                    w.AddResource("Category_SearchFeatures", "Search Feature")
                    'Category Insert Before ID
                    w.AddResource("DisplayName_InsertAtLabel", "Insert before ID")
                    w.AddResource("Description_InsertAtLabel", "Select the ID of a command in the measurement routine to insert before")
                    w.AddResource("DisplayName_SearchLikeString", "Search for (Like)")
                    w.AddResource("Description_SearchLikeString", "Select features using the Like operator")
                    'Reset counters
                    w.AddResource("DisplayName_ResetCounters", "Reset Counters")
                    'Description of Reset counters
                    w.AddResource("Description_ResetCounters", "Reset the internal feature counters")
                    'CoordinateSystem
                    w.AddResource("DisplayName_Koordinatensystem", "Coordinate system")
                    w.AddResource("Description_Koordinatensystem", "Select the coordinate system for the feature measurement")
                    'WriteRMEASReferences
                    w.AddResource("DisplayName_WriteRMEASReferences", "Write RMEAS")
                    ' The value starts with a space, and that space is stored as part of the text.
                    ' The Czech block does the same for this key.
                    w.AddResource("Description_WriteRMEASReferences", " RMEAS-Reference are written directly (DEBUG)")
                    'Available TKFeatures
                    w.AddResource("Category_AvailableTKFeatures", "Available ESF features")
                    'CSV Export
                    w.AddResource("Category_CSVExport", "CSV Export")
                    w.AddResource("DisplayName_IsRemoveMPCommentDuringCSVExport", "Remove MP comment")
                    w.AddResource("Description_IsRemoveMPCommentDuringCSVExport", "Removes the MP comment during the CSV Export")
                    'Category ChangeManagement
                    w.AddResource("Category_Änderungsmanager", "Changemanager")
                    ' In all three blocks the change-management pairs are written display name
                    ' first.
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Comments", "Comments")
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Comments", "Enables/disables the change management for comments")
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Alignments", "Alignments")
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Alignments", "Enables/disables the change management for alignments")
                    ' In every block the threshold pairs follow the change-management pairs
                    ' directly, with no heading key of their own.
                    w.AddResource("Displayname_Threshold_XYZ", "Threshold XYZ")
                    w.AddResource("Description_Threshold_XYZ", "Definition of the threshold for the XYZ values")
                    w.AddResource("Displayname_Threshold_IJK", "Threshold IJK")
                    w.AddResource("Description_Threshold_IJK", "Definition of the threshold for the IJK values")
                    w.AddResource("Displayname_Threshold_TOL", "Threshold tolerances")
                    w.AddResource("Description_Threshold_TOL", "Definition of the threshold for the tolerance values")
                    w.AddResource("Displayname_Threshold_VAR", "Threshold others")
                    w.AddResource("Description_Threshold_VAR", "Definition of the threshold for Var1, Var2, Thickness")
                    w.AddResource("Displayname_Threshold_Mappen", "Threshold for mapping")
                    w.AddResource("Description_Threshold_Mappen", "Definition of the threshold for the mapping of the features")
                    'Category Audiplan_PPP_Misc
                    w.AddResource("Category_Sonstige", "Audiplan/PPP Misc")
                    ' BTAAusrichtungJaNein is a different key from the German-only
                    ' Displayname_AusrichtungJaNein. Only this one has a Description_ with the
                    ' same suffix.
                    w.AddResource("Displayname_BTAAusrichtungJaNein", "BTA alignement")
                    w.AddResource("Description_BTAAusrichtungJaNein", "This enables/disables the so called BTA alignment which is an alignment on the fixture. This specially used at AUDI")
                    w.AddResource("Displayname_ERuleJaNein", "Use E-rules")
                    ' The INS file named here is the file the German Description_RPSKennung refers
                    ' to as "INS-Datei".
                    w.AddResource("Description_ERuleJaNein", "This enables/disables the E-rules from the INS file to create the dimensions")
                    w.AddResource("Displayname_PositionJaNein", "Use position tolerances")
                    w.AddResource("Description_PositionJaNein", "This enables/disables the use of position tolerances")
                    ' This key name contains an umlaut, so the same exact-character rule applies
                    ' as for Category_Änderungsmanager.
                    w.AddResource("Displayname_TasterEinfügenJaNein", "Create Tip commands")
                    w.AddResource("Description_TasterEinfügenJaNein", "This enables/disables the creation of tip commands before each feature")
                    w.AddResource("Displayname_ZweiarmProgrammJaNein", "Create arm2 features")
                    ' The description states the arm 2 rule in words: a positive Y coordinate
                    ' assigns the feature to arm 2. The Czech text under the same key states the
                    ' same rule, and the two should stay in agreement.
                    w.AddResource("Description_ZweiarmProgrammJaNein", "Enables/disables the creation of features for arm2. If the Y coordinate of the feature has a positive sign the feature gets assigned to the arm2.")
                    ' The name has a digit right after the underscore. AddResource takes any
                    ' string as a name, so "10StelligeNamen" is stored as written.
                    w.AddResource("Displayname_10StelligeNamenJaNein", "Cut ID after 10th char")
                    w.AddResource("Description_10StelligeNamenJaNein", "Enables/disables the cut of the ID after the 10th character.")
                    w.AddResource("Category_Bereich", "For Area")
                    ' Displayname_StampingCarBody is just "Area", while its heading reads "For
                    ' Area".
                    w.AddResource("Displayname_StampingCarBody", "Area")
                    w.AddResource("Description_StampingCarBody", "Defines the area were the part program will be used")
                    ' Stamping and BodyConstruction have the same English texts in gb and cz. Only
                    ' de translates them.
                    w.AddResource("Stamping", "Stamping")
                    w.AddResource("BodyConstruction", "Carbody Construction")
                    'Category Dimension
                    w.AddResource("CategoryAttribute_Dimension", "Dimensions")
                    w.AddResource("Displayname_DimensionTolerance", "Tolerance")
                    w.AddResource("Description_DimensionTolerance", "Defines the tolerance for the dimensione that are used in the part program")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Vector deviation")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Select the dimension axis used in the dimension command to report the vector deviation")
                    w.AddResource("Displayname_CreateDimensions", "Create dimensions")
                    w.AddResource("Description_CreateDimensions", "Select wether or not dimension will be written to the IP file")
                    'Category Status Test
                    w.AddResource("PropertiesStatusTest_Wert", "Value:")
                    w.AddResource("PropertiesStatusTest_Vorher", "Previous:")
                    'Category Match ESF with CAD
                    w.AddResource("Category_ESFMatchCAD", "Match with CAD")
                    w.AddResource("Displayname_NumberOfHits", "Number of points")
                    w.AddResource("Description_NumberOfHits", "Number of points used to analyze the CAD")
                    w.AddResource("Displayname_MaxSearchLength", "Search area (mm)")
                    w.AddResource("Description_MaxSearchLength", "The maximal area in which the ESF is searched on the CAD")
                    w.AddResource("Displayname_MaxDistanceESFToCAD", "Treshold Update")
                    w.AddResource("Description_MaxDistanceESFToCAD", "The maximal allowed distance between ESF and CAD")
                    w.AddResource("Displayname_OpenESFDialog", "Open ESF dialog")
                    w.AddResource("Description_OpenESFDialog", "Open the ESF dialog for reading")
                    'Category Probe file
                    w.AddResource("Category_ProbeFile", "Probe file")
                    w.AddResource("Displayname_ProbeFile", "Name")
                    w.AddResource("Description_ProbeFile", "Name of the probe file that is used in the measurement routine")
                    'Category MultiThreading (BG)
                    w.AddResource("Category_MultiThreading", "Multi threading")
                    w.AddResource("Displayname_EnableMultiThreading", "Use multi threading")
                    ' As in the German block, the format string has no arguments, so any brace
                    ' must be doubled.
                    w.AddResource("Description_EnableMultiThreading", String.Format("Enable multithreading for the application. This makes the application work faster in some areas."))
                    w.AddResource("Displayname_NumberOfThreads", "Number of threads")
                    w.AddResource("Description_NumberOfThreads", "The number of simultaneous threads.")
                ' Czech block. It has the same key set as gb, including the Category_Sonstige
                ' group. Like gb, it writes no Description_Elementerkennung_LIKE and none of the
                ' 3-2-1 alignment keys.
                Case "cz"
                    ' Here the Properties title ("Vlastnosti") differs from
                    ' Displayname_ImportSettings ("Nastavení"). In de and gb the two share one
                    ' text.
                    w.AddResource("DockableContent_Properties.Title", "Vlastnosti")
                    w.AddResource("DockableContent_TKFeatures.Title", "Prvky VW Toolkit")
                    'Category CSV generator conditions
                    w.AddResource("CategoryAttribute_ElementtypErkennung", "Zákazníkem specifikovaná pravidla")
                    w.AddResource("Displayname_Company", "Společnost")
                    w.AddResource("Description_Company", "Vyberte pravidla konkrétního zákazníka pro " & ControlChars.NewLine &
                    "import")
                    'Cagetory Einstellungen
                    w.AddResource("Displayname_ImportSettings", "Nastavení")
                    'Category write options
                    w.AddResource("DisplayName_WriteVWToolkitFeatures", "Zapsat ESF")
                    'Category options
                    w.AddResource("Category_Standardpart", "Standardní díl")
                    w.AddResource("Description_IsLoadStandardpartFromVWMPFolder", "Použít soubor standardních dílů ze složky VWMP v PC-DMIS")
                    w.AddResource("Displayname_IsLoadStandardpartFromVWMPFolder", "Ze složky VWMP")
                    'Category for the IXVIVANIpp export
                    w.AddResource("Category_ExportIXVIVANIpp", "Export IXVIVANIpp")
                    w.AddResource("Description_IsShowMissingFeatures", "Během exportu do IXVIVANIpp zobrazit chybějící prvky v měřicím programu")
                    w.AddResource("Displayname_IsShowMissingFeatures", "Zobrazit chybějící prvky")
                    'Category others
                    w.AddResource("Category_Others", "Ostatní")
                    w.AddResource("Description_SearchOnComments", "Zobrazuje ovládací prvky pro vyhledávání v komentářích")
                    w.AddResource("Displayname_SearchOnComments", "Hledejte v komentářích")
                    ' The value is two lines, split after "Zobrazit filtr", with the same layout
                    ' as the de and gb texts.
                    w.AddResource("Description_IsBitOnLayerFilterEnabled", "Zobrazit filtr" & ControlChars.NewLine &
                    "dle bitů vrstvy")
                    w.AddResource("Displayname_IsBitOnLayerFilterEnabled", "Zapnout filtr dle bitu vrstvy")
                    w.AddResource("Description_IsAutoLoadCSV", "Import posledního CSV souboru" & ControlChars.NewLine &
                    "při startu")
                    w.AddResource("Displayname_IsAutoLoadCSV", "CSV Auto Import")
                    ' The first line of this value is the gb English phrase "Measurement routine
                    ' imports"; only the second line, "při startu", is Czech.
                    w.AddResource("Description_IsAutoLoadMR", "Measurement routine imports" & ControlChars.NewLine &
                    "při startu")
                    w.AddResource("Displayname_IsAutoLoadMR", "MR Auto Import")
                    w.AddResource("Description_IsAttachedPPVisible", "Přepíná viditelnost přiřazených měřících programů")
                    w.AddResource("Displayname_IsAttachedPPVisible", "Připojené programy")
                    w.AddResource("Description_IsAutoCreateRMEASFeatures", "Zobrazí dialogové okno, pokud jsou PO body" & ControlChars.NewLine &
                    "s referencí RMEAS přidány do měřícího programu")
                    w.AddResource("Displayname_IsAutoCreateRMEASFeatures", "Zobrazit dialog RMEAS")
                    ' This description and the next three keys, up to Displayname_IsShowIPEGroups,
                    ' store the gb English text unchanged, line breaks included.
                    w.AddResource("Description_IsShowXYZCoordColumn", "Show the X,Y and Z coordinate" & ControlChars.NewLine &
                    "in additional columns on the datagrid")
                    w.AddResource("Displayname_IsShowXYZCoordColumn", "Show XYZ")
                    w.AddResource("Description_IsShowIPEGroups", "Show IPE features" & ControlChars.NewLine &
                    "of type IPEGroup")
                    w.AddResource("Displayname_IsShowIPEGroups", "Show IPE Groups")
                    w.AddResource("Description_IsEnableEvents", "Povoluje událost OnAddObject ke shromažďování" & ControlChars.NewLine &
                    "PO bodů, které jsou odkazy jako funkce RMEAS")
                    w.AddResource("Displayname_IsEnableEvents", "Událost OnAddObject")
                    'Category Write Options
                    w.AddResource("Category_WriteOptions", "Volby zápisu")
                    w.AddResource("Category_Elemente", "Prvek")
                    'Category write elements
                    w.AddResource("Displayname_WriteGroups", "Zapsat skupiny")
                    w.AddResource("Description_WriteGroups", "Příkazy jsou seskupeny")
                    w.AddResource("Displayname_WriteStructurLabels", "Zapsat štítky")
                    w.AddResource("Description_WriteStructurLabels", "Prvky budou strukturovány pomocí štítků")
                    ' "autom." is an abbreviation, and its period is part of the stored text.
                    w.AddResource("Displayname_WritePCDAutoFeature", "Zapsat autom. prvky")
                    w.AddResource("Description_WritePCDAutoFeature", "Pokud je to možné, zapíše do měřicího programu automatický prvek PCD")
                    w.AddResource("Displayname_IPDFile", "Soubor IPD")
                    w.AddResource("Description_IPDFile", "Soubor s technologií IPD s výchozími vlastnostmi prvků")
                    w.AddResource("Displayname_PCDVisible", "PC-DMIS viditelný")
                    w.AddResource("Description_PCDVisible", "Přepíná PC-DMIS během psaní" & ControlChars.NewLine &
                    "viditelný/neviditelný")
                    ' The cz display name adds "(TIP)" in capitals, while
                    ' Displayname_TasterEinfügenJaNein below uses "(Tip)".
                    w.AddResource("Displayname_AddTips", "Zapsat příkaz dotyku (TIP)")
                    w.AddResource("Description_AddTips", "Zapsat příkazy dotyku dle vektoru prvku")
                    w.AddResource("Displayname_PointTyp", "Typ bodu")
                    w.AddResource("Description_PointTyp", "Vyberte typ bodu v PC-DMIS")
                    w.AddResource("Displayname_IsRTInApproachDirection", "RT ve směru přiblížení")
                    w.AddResource("Description_IsRTInApproachDirection", "Vyberte pravidlo pro report vektoru")
                    'Category Alignment
                    w.AddResource("Category_Alignment", "Vyrovnání")
                    w.AddResource("Displayname_RPSAdjustment", "RPS prvky")
                    w.AddResource("Description_RPSAdjustment", "Seřídit RPS prvky během vyrovnání")
                    'Category Einstellpunkte
                    w.AddResource("Category_Einstellpunkte", "Nastavovací body")
                    w.AddResource("Category_Einstellen", "Seřízení")
                    w.AddResource("Displayname_Einstellpunkte", "Nastavovací body")
                    w.AddResource("Description_Einstellpunkte", "Vybrat typ nastavovacího přípravku")
                    w.AddResource("Displayname_IsFullScreenComment", "Komentář na celou obrazovku")
                    w.AddResource("Description_IsFullScreenComment", "Vybrat typ komenáře pro nastavovací přípravek")
                    'Category Suchlauf
                    w.AddResource("Displayname_Suchlauf", "Hledání otvoru")
                    w.AddResource("Description_Suchlauf", "Vybrat typ vyhledávání otvoru")
                    w.AddResource("Displayname_SuchlaufKriterium", "Kritéria vyhledávání otvoru")
                    w.AddResource("Description_SuchlaufKriterium", "Zvolit vzdálenost hledání otvoru")
                    w.AddResource("Displayname_SuchlauftiefeModus", "Hloubka hledání dle")
                    w.AddResource("Description_SuchlauftiefeModus", "Zvolit režim hloubky pro hledání otvoru")
                    w.AddResource("Displayname_LangesLochAusrichten", "Zarovnání dlouhé díry")
                    w.AddResource("Description_LangesLochAusrichten", "Volitelné vyrovnání pro všechny dlouhé otvory")
                    w.AddResource("Displayname_Suchlauftiefe", "Hloubka hledání")
                    w.AddResource("Displayname_Elementtiefe", "Hloubka prvku")
                    w.AddResource("Description_Suchlauftiefe", "Zvolit hloubku hledání otvoru")
                    'Insert at
                    w.AddResource("Displayname_InsertAtMode", "Vložit v")
                    w.AddResource("Description_InsertAtMode", "Vyberte místo vložení v měřícím programu: " & ControlChars.NewLine &
                    "- pod aktuální pozicí kurzoru" & ControlChars.NewLine &
                    "- nad vybraným ID" & ControlChars.NewLine &
                    "- na konec měřícího programu")
                    w.AddResource("DisplayName_AutoAssignArms", "Přiřadit rameno")
                    w.AddResource("Description_AutoAssignArms", "Použít souřadnice Y pro přiřazení prostředí ramen")
                    w.AddResource("Displayname_IsSchreibenFromEventSelected", "Přímý zápis")
                    w.AddResource("Description_IsSchreibenFromEventSelected", "Přímý zápis cílového prvku")
                    w.AddResource("DisplayName_IsVWNormSchritteSchreiben", "Kroky dle VW-Normy")
                    w.AddResource("Description_IsVWNormSchritteSchreiben", "Kroky z nedávné platné normy VW budou zapsány jako komentáře do měřicího programu")
                    'Category Dimensions
                    w.AddResource("Category_Dimensions", "Rozměry")
                    w.AddResource("Displayname_IsXYZOutputUnconditioned", "Vždy vyhodnotit XYZ")
                    w.AddResource("Description_IsXYZOutputUnconditioned", "Vždy vyhodnotit X,Y,Z pro každý prvek")
                    ' These dimension keys are written again under the Dimension category below.
                    ' There, Description_DimensionTolerance,
                    ' Description_DimensionAxisForSurfaceVector and Description_CreateDimensions
                    ' have wording different from these. Change both copies together.
                    w.AddResource("Displayname_DimensionTolerance", "Tolerance")
                    w.AddResource("Description_DimensionTolerance", "Definuje toleranci pro rozměry, které se používají v měřícím programu")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Odchylka vektoru")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Vybrat osu rozměru, použitou v příkazu rozměru, pro vyhodnocení vektorové odchylky")
                    w.AddResource("Displayname_CreateDimensions", "Vytvořit rozměry")
                    w.AddResource("Description_CreateDimensions", "Zvolte, zda budou do souboru IP zapsány rozměry")
                    'OutputCase
                    w.AddResource("Displayname_OutputCase", "Výstup do")
                    w.AddResource("Description_OutputCase", "Řídí výstup rozměrů")
                    'Category Search Features
                    w.AddResource("Category_SearchFeatures", "Hledat prvek")
                    'Category Insert Before ID
                    w.AddResource("DisplayName_InsertAtLabel", "Vložit před ID")
                    w.AddResource("Description_InsertAtLabel", "Vybrat ID příkazu v měřícím programu, který chcete předtím vložit")
                    w.AddResource("DisplayName_SearchLikeString", "Hledat (jako)")
                    w.AddResource("Description_SearchLikeString", "Vyberte prvky pomocí operátoru Podobné")
                    'Reset counters
                    w.AddResource("DisplayName_ResetCounters", "Reset čítače")
                    'Description of Reset counters
                    w.AddResource("Description_ResetCounters", "Obnovit interní čítač prvků")
                    'CoordinateSystem
                    w.AddResource("DisplayName_Koordinatensystem", "Coordinate system")
                    w.AddResource("Description_Koordinatensystem", "Select the coordinate system for the feature measurement")
                    'WriteRMEASReferences
                    w.AddResource("DisplayName_WriteRMEASReferences", "Zapsat RMEAS")
                    w.AddResource("Description_WriteRMEASReferences", " RMEAS-Reference jsou zapsány přímo (DEBUG)")
                    'Available TKFeatures
                    w.AddResource("Category_AvailableTKFeatures", "Dostupné prvky ESF")
                    'CSV Export
                    w.AddResource("Category_CSVExport", "CSV Export")
                    w.AddResource("DisplayName_IsRemoveMPCommentDuringCSVExport", "Odstranit komentáře MP")
                    w.AddResource("Description_IsRemoveMPCommentDuringCSVExport", "Odstraní komentář MP během exportu CSV")
                    'Category ChangeManagement
                    w.AddResource("Category_Änderungsmanager", "Správce změn")
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Comments", "Komentáře")
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Comments", "Aktivuje / zakazuje správu změn pro komentáře")
                    w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Alignments", "Vyrovnání")
                    w.AddResource("Description_IsChangemanagerSupportEnabledFor_Alignments", "Aktivuje / zakazuje správu změn pro vyrovnání")
                    ' The five Threshold pairs use the same keys, in the same order, as in de and
                    ' gb.
                    w.AddResource("Displayname_Threshold_XYZ", "Práh XYZ")
                    w.AddResource("Description_Threshold_XYZ", "Definice prahové hodnoty pro hodnoty XYZ")
                    w.AddResource("Displayname_Threshold_IJK", "Práh IJK")
                    w.AddResource("Description_Threshold_IJK", "Definice prahové hodnoty pro IJK")
                    w.AddResource("Displayname_Threshold_TOL", "Prahové tolerance")
                    w.AddResource("Description_Threshold_TOL", "Definice prahové hodnoty pro toleranci")
                    w.AddResource("Displayname_Threshold_VAR", "Jiné prahové hodnoty")
                    w.AddResource("Description_Threshold_VAR", "Definice prahové hodnoty pro Var1, Var2, Tloušťka")
                    w.AddResource("Displayname_Threshold_Mappen", "Prahová hodnota pro mapování")
                    w.AddResource("Description_Threshold_Mappen", "Definice prahové hodnoty pro mapování prvků")
                    'Category Audiplan_PPP_Misc
                    w.AddResource("Category_Sonstige", "Audiplan / PPP Ostatní")
                    w.AddResource("Displayname_BTAAusrichtungJaNein", "BTA vyrovnání")
                    w.AddResource("Description_BTAAusrichtungJaNein", "Tímto povolíte / zakážete takzvané vyrovnání BTA, které je vyrovnáno na přípravek. Toto je speciálně používáno u AUDI")
                    w.AddResource("Displayname_ERuleJaNein", "Použijte pravidla E")
                    w.AddResource("Description_ERuleJaNein", "Toto povolí / zakáže E-pravidla z souboru INS pro vytvoření rozměrů")
                    w.AddResource("Displayname_PositionJaNein", "Použít tolerance polohy")
                    w.AddResource("Description_PositionJaNein", "To umožňuje / zakazuje použití tolerancí polohy")
                    w.AddResource("Displayname_TasterEinfügenJaNein", "Vytvořit příkazy dotyku (Tip)")
                    w.AddResource("Description_TasterEinfügenJaNein", "Tímto povolíte / zakážete vytváření příkazů dotyku před každou funkcí")
                    w.AddResource("Displayname_ZweiarmProgrammJaNein", "Vytvořit prvky ramene 2")
                    w.AddResource("Description_ZweiarmProgrammJaNein", "Aktivuje / zakazuje vytváření prvků pro rameno 2. Pokud je souřadnice Y kladná, funkce se přiřadí k rameni2.")
                    w.AddResource("Displayname_10StelligeNamenJaNein", "Omezit ID po 10. znaku")
                    w.AddResource("Description_10StelligeNamenJaNein", "Aktivuje / zakazuje omezení ID po 10. znaku.")
                    w.AddResource("Category_Bereich", "Pro oblast")
                    w.AddResource("Displayname_StampingCarBody", "Oblast")
                    w.AddResource("Description_StampingCarBody", "Definuje oblast, ve které bude použit měřící program")
                    w.AddResource("Stamping", "Stamping")
                    w.AddResource("BodyConstruction", "Carbody Construction")
                    'Category Dimension
                    w.AddResource("CategoryAttribute_Dimension", "Rozměry")
                    ' This is the second write of the Czech dimension keys. See the note at the
                    ' first copy above.
                    w.AddResource("Displayname_DimensionTolerance", "Tolerance")
                    w.AddResource("Description_DimensionTolerance", "Definuje toleranci pro rozměry, které se používajá v měřícím programu")
                    w.AddResource("Displayname_DimensionAxisForSurfaceVector", "Odchylka vektoru")
                    w.AddResource("Description_DimensionAxisForSurfaceVector", "Zvolit osu rozměru, použitou v příkazu rozměru pro vyhodnocení vektorové odchylky")
                    w.AddResource("Displayname_CreateDimensions", "Vytvořit rozměry")
                    w.AddResource("Description_CreateDimensions", "Vybrat, zda budou do souboru IP zapsány rozměry")
                    'Category Status Test
                    w.AddResource("PropertiesStatusTest_Wert", "Hodnota:")
                    w.AddResource("PropertiesStatusTest_Vorher", "Předchozí:")
                    'Category Match ESF with CAD
                    w.AddResource("Category_ESFMatchCAD", "Match with CAD")
                    w.AddResource("Displayname_NumberOfHits", "Number of points")
                    w.AddResource("Description_NumberOfHits", "Number of points used to analyze the CAD")
                    w.AddResource("Displayname_MaxSearchLength", "Search area (mm)")
                    w.AddResource("Description_MaxSearchLength", "The maximal area in which the ESF is searched on the CAD")
                    w.AddResource("Displayname_MaxDistanceESFToCAD", "Treshold Update")
                    w.AddResource("Description_MaxDistanceESFToCAD", "The maximal allowed distance between ESF and CAD")
                    w.AddResource("Displayname_OpenESFDialog", "Open ESF dialog")
                    w.AddResource("Description_OpenESFDialog", "Open the ESF dialog for reading")
                    'Category Probe file
                    w.AddResource("Category_ProbeFile", "Probe file")
                    w.AddResource("Displayname_ProbeFile", "Name")
                    w.AddResource("Description_ProbeFile", "Name of the probe file that is used in the measurement routine")
                    'Category MultiThreading (BG)
                    w.AddResource("Category_MultiThreading", "Vícevláknové zpracování")
                    ' Unlike the two groups just above, the multithreading group is translated
                    ' into Czech.
                    w.AddResource("Displayname_EnableMultiThreading", "Použít více vláken")
                    ' The format string has no arguments, so any brace added here must be doubled.
                    w.AddResource("Description_EnableMultiThreading", String.Format("Povolit multithreading pro aplikaci. Díky tomu aplikace v některých oblastech funguje rychleji."))
                    w.AddResource("Displayname_NumberOfThreads", "Počet vláken")
                    w.AddResource("Description_NumberOfThreads", "Počet souběžných vláken.")

            End Select
        End Sub


    End Class

End Namespace
