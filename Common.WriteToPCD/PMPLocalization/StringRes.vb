Imports System.IO
Imports System.Reflection
Imports Common.BasisKlassen
Imports Common.PCDWrapper
Imports Common.Localization
Imports Common.ProcessINSFile.FindMaxRecDef

Namespace PMPLocalization

    ''' <summary>
    ''' StringRes writes one German and one English resource file into the per-user application data
    ''' folder and answers single lookups from them. Every new instance rewrites both files from the
    ''' literals in Make_ResX and its helpers. Those literals are therefore the only lasting source
    ''' of the texts: anything edited in the files on disk is lost at the next construction.
    ''' </summary>
    Public Class StringRes
        ''' <summary>
        ''' This is the target folder. It is set once in New, created there if missing, and not
        ''' changed afterwards.
        ''' </summary>
        Private DI As DirectoryInfo
        ''' <summary>
        ''' The Make paths are the files written by Make_ResX; New sets them to the same names as
        ''' the Read paths.
        ''' </summary>
        Private MakeRESX_de As String
        ''' <summary>
        ''' English output path. Make_ResX reads it at the moment it creates the "gb" writer, so New
        ''' has to assign it before calling Make_ResX("gb"); no fallback path exists.
        ''' </summary>
        Private MakeRESX_gb As String
        ''' <summary>
        ''' The Read paths are the files opened by Read_ResX and Read_ResX_Image; New sets them to
        ''' the same names as the Make paths.
        ''' </summary>
        Private ReadRESX_de As String
        ''' <summary>
        ''' English read path. Both readers open it for "gb" and for every other code except "de",
        ''' so lookups with Nothing, "", "en" or "DE" all read this file.
        ''' </summary>
        Private ReadRESX_gb As String

        ''' <summary>
        ''' The order matters. The paths are set first, then the folder is made sure to exist, then
        ''' both files are written. Only after that can Read_ResX or Read_ResX_Image through this
        ''' instance find a complete, current file.
        ''' </summary>
        Sub New()

            ' The folder is the roaming application data folder plus Application.CompanyName and
            ' Application.ProductName, which come from the entry assembly's attributes. Example:
            ' <ApplicationData>\<CompanyName>\<ProductName>\AudiplanPMPKonverter.de-DE.resx.
            ' Changing either attribute moves both files to a new folder, and files in the old
            ' folder are then neither read nor rewritten.
            DI = New DirectoryInfo(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\" + System.Windows.Forms.Application.CompanyName + "\" + System.Windows.Forms.Application.ProductName)
            ' The write paths are identical to the read paths set below, so Make_ResX overwrites
            ' exactly the files the readers open. The de-DE and en-GB suffixes are only part of
            ' the file names; the file is selected by the codes "de" and "gb", not by culture.
            MakeRESX_de = DI.FullName & "\AudiplanPMPKonverter.de-DE.resx"
            ' Both output names are built from the same DI.FullName, so the German and English
            ' files always sit side by side in one folder. Example: if DI.FullName is C:\X, this
            ' path is C:\X followed by a backslash and the file name ending in .en-GB.resx.
            MakeRESX_gb = DI.FullName & "\AudiplanPMPKonverter.en-GB.resx"

            ' These must stay equal to MakeRESX_de and MakeRESX_gb. If they differed, the readers
            ' would not see what the constructor just wrote.
            ReadRESX_de = DI.FullName & "\AudiplanPMPKonverter.de-DE.resx"
            ' The backslash before the file name is needed because DI.FullName, built from a path
            ' without a trailing separator, ends in the product folder name itself. Without it,
            ' the name would be glued onto the folder name.
            ReadRESX_gb = DI.FullName & "\AudiplanPMPKonverter.en-GB.resx"

            'Prüfen ob das verzeichniss vorhanden ist 
            If Not DI.Exists Then
                ' The folder must exist before Make_ResX runs, because the writer opens its file
                ' by full path, and a missing folder makes that fail. DirectoryInfo.Create also
                ' builds missing parent folders. DI.Exists reflects the state at the time DI was
                ' created in this constructor.
                DI.Create()
            End If

            'Standarddatei
            ' ------------- 

            Make_ResX("de")
            ' Both files are regenerated on every construction, so each new StringRes costs two
            ' full file writes. A lookup made through this instance never sees a file older than
            ' the literals below.
            Make_ResX("gb")

        End Sub

        ''' <summary>
        ''' Returns the entry whose key equals key, cast to Image, or Nothing when no key matches.
        ''' The whole file is parsed from its start on every call, so each lookup costs one full
        ''' read.
        ''' </summary>
        Public Function Read_ResX_Image(ByVal language As String, ByVal key As String) As System.Drawing.Image
            ' A new reader is built on every call and nothing is cached between calls. A file
            ' rewritten by a later StringRes instance is therefore seen by the very next lookup.
            Dim rr As System.Resources.ResXResourceReader
            ' Only "de" selects the German file. "gb", any other value, and Nothing all select the
            ' English file. Select Case compares under the file's Option Compare setting, so with
            ' the default Binary, "DE" and "de-DE" also fall back to English.
            Select Case language
                ' The match is on the whole string. " de" or "de " do not equal "de" and fall
                ' through to Case Else, which opens the English file.
                Case "de"
                    ' Opens the file that Make_ResX("de") wrote during New. The content is that of
                    ' the last StringRes constructed in this user profile.
                    rr = New System.Resources.ResXResourceReader(ReadRESX_de)
                ' This case and Case Else build the same reader on ReadRESX_gb, so removing either
                ' would not change which file is opened for "gb".
                Case "gb"
                    rr = New System.Resources.ResXResourceReader(ReadRESX_gb)
                Case Else
                    ' Worked example: language "en" reaches this line. A lookup of key K then
                    ' scans the English file and returns the entry for K, or Nothing when K is
                    ' absent.
                    rr = New System.Resources.ResXResourceReader(ReadRESX_gb)
            End Select
            rr.GetEnumerator()

            ' Enumerate resources listing image files.
            Dim iDict As System.Collections.IDictionaryEnumerator = rr.GetEnumerator()
            ' Filled on each MoveNext pass. Key is converted with ToString before the comparison
            ' below, so the test is always text against text whatever type the reader reports for
            ' the name.
            Dim DictEntry As System.Collections.DictionaryEntry

            ' The scan stops at the first entry whose key matches, so a key is found only once per
            ' call.
            While iDict.MoveNext()
                ' Current is typed Object. The CType unboxes the DictionaryEntry, whose Key holds
                ' the resource name given to AddResource and whose Value holds the stored object.
                DictEntry = CType(iDict.Current, System.Collections.DictionaryEntry)
                ' If the value stored under key is not an Image, this CType throws
                ' InvalidCastException instead of returning Nothing.
                If DictEntry.Key.ToString = key Then
                    Return (CType(DictEntry.Value, System.Drawing.Image))
                End If
            End While
            ' Reached only after MoveNext has returned False, meaning every key in the file was
            ' compared with key and none matched.
            rr.Close()

            ' This line is reached only when no key matched. Callers receive Nothing, not an
            ' exception, for an unknown key.
            Return Nothing

        End Function

        ''' <summary>
        ''' Returns the text stored under key in the file chosen by language, or "" when the key is
        ''' absent from that file. Only the language code falls back to English. A key missing from
        ''' the German file is not looked up in the English one, so the caller gets "".
        ''' </summary>
        Public Function Read_ResX(ByVal language As String, ByVal key As String) As String
            ' Same per-call pattern as Read_ResX_Image: one fresh reader on the chosen path,
            ' opened for this lookup only.
            Dim rr As System.Resources.ResXResourceReader
            ' The selection is the same as in Read_ResX_Image: "de" picks the German file and
            ' every other value picks the English one.
            Select Case language
                ' Worked example: Read_ResX("de", "frmMainMnuFile") lands here and returns
                ' "Datei". The same key with "gb" returns "&File", because the English block
                ' stores an access-key marker there.
                Case "de"
                    rr = New System.Resources.ResXResourceReader(ReadRESX_de)
                ' As in the image reader, "gb" and Case Else open the same path.
                Case "gb"
                    rr = New System.Resources.ResXResourceReader(ReadRESX_gb)
                Case Else
                    ' Example: Read_ResX("xx", "frmMainMnuFile") returns "&File" from the English
                    ' file. The unknown code raises no error and is not reported.
                    rr = New System.Resources.ResXResourceReader(ReadRESX_gb)
            End Select
            rr.GetEnumerator()

            ' Enumerate resources.
            Dim iDict As System.Collections.IDictionaryEnumerator = rr.GetEnumerator()
            ' Holds each entry in turn. Its Value is a String for every entry Make_ResX and its
            ' helpers write, so the ToString below returns the stored text unchanged.
            Dim DictEntry As System.Collections.DictionaryEntry

            ' Each call re-reads the file from the start. Looking up many texts in a row costs one
            ' full parse per text.
            While iDict.MoveNext()
                ' Current arrives as Object and is unboxed here. Its Key is the exact name passed
                ' to AddResource, dots, hyphens and umlauts included.
                DictEntry = CType(iDict.Current, System.Collections.DictionaryEntry)
                ' String = here follows Option Compare. Under the default Binary the match is
                ' case-sensitive, so the key must be spelled exactly as written in Make_ResX.
                If DictEntry.Key.ToString = key Then
                    ' The stored text is returned as written, including its vbCrLf line breaks and
                    ' any & access-key markers.
                    Return (DictEntry.Value.ToString)
                End If
            End While

            ' Reached only when the loop has visited every entry without finding key. The reader
            ' is closed before "" is returned.
            rr.Close()

            ' An unknown key yields "" rather than Nothing, so callers get an empty string and no
            ' exception for a missing text.
            Return ""

        End Function

        ''' <summary>
        ''' Writes one complete resource file for "de" or "gb". Every key in the "de" block needs
        ''' the identically spelled key in the "gb" block, because Read_ResX matches keys exactly
        ''' and returns "" for a key missing from the chosen file.
        ''' </summary>
        Public Sub Make_ResX(ByVal language As String)
            ' Assigned only inside the "de" and "gb" cases. Every AddResource and Close in this
            ' method runs within the case that created it, so no path uses it unassigned.
            Dim rwS As System.Resources.ResXResourceWriter
            ' The constructor calls this once with "de" and once with "gb". These are the only two
            ' values that produce a file.
            Select Case language
                ' The file at MakeRESX_de is replaced, not appended to. Only keys added through
                ' rwS before its Close end up in it.
                Case "de"
                    'Deutsch
                    ' ------------- 
                    rwS = New System.Resources.ResXResourceWriter(MakeRESX_de)

                    'frmMain
                    ' -------------  
                    rwS.AddResource("frmMainText", "AUDIPLAN/PMP Konverter")

                    'Menu Datei
                    ' ------------
                    rwS.AddResource("frmMainMnuFile", "Datei")
                    'frmMainmnuFileItemImport
                    rwS.AddResource("frmMainMnuFileItemImport", "Einlesen AUDIPLAN/PMP Datei")
                    ' This key ends in Statusbar with a lower-case b, while the exit item's key
                    ' ends in StatusBar. Lookups match exactly, so each status text must be
                    ' requested with its own spelling in both languages.
                    rwS.AddResource("frmMainMnuFileItemImportStatusbar", "Einlesen einer AUDIPLAN oder PMP Datei nach PC-DMIS")
                    ' A FileDialog filter consists of description and pattern pairs separated by
                    ' "|", so the number of "|" characters must be odd. This one has 1, giving one
                    ' entry. Only the description part is translated; the *.ins pattern must stay
                    ' the same in both languages.
                    rwS.AddResource("frmMainMnuFileItemImportodlgImportPMPFileFilter", "AUDIPLAN/PMP - Dateien (*.ins)|*.ins")
                    ' Filter and title for the import dialog share the stem
                    ' frmMainMnuFileItemImportodlgImportPMPFile, followed by Filter or Title.
                    rwS.AddResource("frmMainMnuFileItemImportodlgImportPMPFileTitle", "Auswahl der AUDIPLAN/PMP - Datei")
                    ' The German and English texts for this key are the same two words, so
                    ' switching the language code returns an unchanged menu text.
                    rwS.AddResource("frmMainMnuFileItemExport", "IST Export")
                    'Beenden
                    rwS.AddResource("frmMainMnuFileItemExit", "&Beenden")
                    ' The & in the exit text just above marks the following letter as the Windows
                    ' Forms access key and is not displayed. The German and English texts mark
                    ' different letters ("B" and "x"), and a literal ampersand would have to be
                    ' written as &&.
                    rwS.AddResource("frmMainMnuFileItemExitStatusBar", "Beendet den AUDIPLAN/PMP Konverter")

                    ' The key starts with Ö. ResX files are XML and store such characters as text,
                    ' and Read_ResX compares them character by character. The English block
                    ' therefore repeats the identical Ö spelling.
                    rwS.AddResource("Öffnen_ToolStripButton_Text", "Öffnen")
                    ' Text and ToolTipText for one button are two independent entries. Changing
                    ' one never alters the other.
                    rwS.AddResource("Öffnen_ToolStripButton_ToolTipText", "Einlesen einer INS Datei")
                    ' This key is written a second time further down in this block with a
                    ' different text. Read_ResX returns at most one value per key, so editing only
                    ' one of the two occurrences may not change the tooltip that is shown.
                    rwS.AddResource("IPD_ToolStripButton_ToolTipText", "Öffnet die PC-DMIS Technologiedatei (IPD)")

                    ' The visibility entries come as Text and ToolTipText pairs for two menu
                    ' items. The tooltips carry the speed remark in parentheses: langsam for
                    ' visible, schnell for invisible.
                    rwS.AddResource("Sichtbar_ToolStripMenuItem_Text", "Sichtbar")
                    ' The parenthesised speed remark here matches the one in
                    ' ToolStripButtonVisible_NowPCDIsVisible further down. Both texts need editing
                    ' if the wording changes.
                    rwS.AddResource("Sichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS ist sichtbar beim Einlesen (langsam)")

                    ' Mirror of the Sichtbar pair with the opposite state. The key stems differ
                    ' only by the prefix Un.
                    rwS.AddResource("Unsichtbar_ToolStripMenuItem_Text", "Unsichtbar")
                    ' The tooltip says schnell, the counterpart of langsam in the Sichtbar
                    ' tooltip. The English block keeps the pairing as fast and slow.
                    rwS.AddResource("Unsichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS ist unsichtbar beim Einlesen (schnell)")

                    ' Setting and removing the anchor are two menu items, each with its own Text
                    ' and ToolTipText key. The toolbar state texts for the same feature are the
                    ' ToolStripButtonVisible_NowTheDialogIs keys further down.
                    rwS.AddResource("AnkerSetzen_ToolStripMenuItem_Text", "Anker setzen")
                    rwS.AddResource("AnkerSetzen_ToolStripMenuItem_ToolTipText", "Der Dialog setzt einen Anker ans Bearbeitungsfenster")

                    ' The key contains ö. As with the Öffnen keys, the English block has to repeat
                    ' the same umlaut for the lookup to succeed.
                    rwS.AddResource("AnkerLösen_ToolStripMenuItem_Text", "Anker lösen")
                    rwS.AddResource("AnkerLösen_ToolStripMenuItem_ToolTipText", "Löst den Anker des Dialogs")

                    ' Only a ToolTipText key exists for the split button. A lookup of
                    ' Config_ToolStripSplitButton_Text finds no entry, so Read_ResX returns "".
                    rwS.AddResource("Config_ToolStripSplitButton_ToolTipText", "Konfiguration")
                    ' The space and three dots are part of the stored value and come back
                    ' unchanged from Read_ResX.
                    rwS.AddResource("Import_ToolStripMenuItem_Text", "Lesen ...")
                    rwS.AddResource("Import_ToolStripMenuItem_ToolTipText", "Einlesen einer Konfiguration")

                    ' Export pairs with Import above. It has the same Text and ToolTipText
                    ' structure, and both texts end in a space and three dots.
                    rwS.AddResource("Export_ToolStripMenuItem_Text", "Speichern ...")
                    rwS.AddResource("Export_ToolStripMenuItem_ToolTipText", "Abspeichern einer Konfiguration")

                    ' This is the second write of IPD_ToolStripButton_ToolTipText into the German
                    ' file, with a text that differs from the first. Keep both in view when
                    ' changing this tooltip.
                    rwS.AddResource("IPD_ToolStripButton_ToolTipText", "AUDIPLAN/PMP Standard Technologiedatei für den Import festlegen")

                    ' Each file names the two languages in its own language: this file stores
                    ' Deutsch and Englisch, the English file German and English.
                    rwS.AddResource("Deutsch_ToolStripMenuItem_Text", "Deutsch")
                    rwS.AddResource("Englisch_ToolStripMenuItem_Text", "Englisch")
                    ' This text is identical to frmMainMnuSetupItemSelectLanguageStatusBar. The
                    ' two keys are separate entries, so editing one leaves the other untouched.
                    rwS.AddResource("Sprache_ToolStripDropDownButton_ToolTipText", "Sprache der Benutzeroberfläche auswählen")

                    ' The Gruppieren menu keys carry no _Text suffix, unlike the
                    ' ToolStripMenuItem_Text keys above. A lookup needs the name exactly as
                    ' written here.
                    rwS.AddResource("GruppierenEin_ToolStripMenuItem", "Gruppieren")
                    ' The off state adds Nicht in front of the on-state word. The English pair
                    ' does the same with Don't.
                    rwS.AddResource("GruppierenAus_ToolStripMenuItem", "Nicht Gruppieren")
                    ' vbCrLf splits this tooltip into two lines. The English text for the same key
                    ' also breaks into two lines.
                    rwS.AddResource("GruppierenEin_ToolStripDropDownButton_ToolTipText", "Die AUDIPLAN/PMP Elemente werden" & vbCrLf & "in Elementgruppen gruppiert")
                    ' Like the Ein tooltip above, this one has two lines. The only difference
                    ' between them is the word nicht at the end of the first line.
                    rwS.AddResource("GruppierenAus_ToolStripDropDownButton_ToolTipText", "Die AUDIPLAN/PMP Elemente werden nicht" & vbCrLf & "in Elementgruppen gruppiert")

                    'frmMain Einrichten
                    ' ------------- 
                    rwS.AddResource("frmMainMnuSetup", "&Einrichten")

                    'Einrichten Sprache
                    rwS.AddResource("frmMainMnuSetupItemSelectLanguage", "Sprache")
                    ' Same wording as Sprache_ToolStripDropDownButton_ToolTipText, stored under a
                    ' second key.
                    rwS.AddResource("frmMainMnuSetupItemSelectLanguageStatusBar", "Sprache der Benutzeroberfläche auswählen")

                    'Einrichten Import Defaults
                    rwS.AddResource("frmMainmnuSetupItemImportDefaults", "Technologiedatei")

                    'Einrichten Visible/Unvisible
                    rwS.AddResource("ToolStripButtonVisible_NowPCDIsInVisible", "PC-DMIS ist nicht sichtbar beim Einlesen (schnell)" & vbCrLf & "Die Taste drücken um PC-DMIS sichbar zu machen")
                    ' This is one of a pair with NowPCDIsInVisible above. Each text has two lines:
                    ' the current state first, then what pressing the button does.
                    rwS.AddResource("ToolStripButtonVisible_NowPCDIsVisible", "PC-DMIS ist sichtbar beim Einlesen (langsam)" & vbCrLf & "Die Taste drücken um PC-DMIS nicht sichbar zu machen")

                    'Einrichten Docked / UnDocked
                    rwS.AddResource("ToolStripButtonVisible_NowTheDialogIsDocked", "Jetzt ist der Dialog an das PC-DMIS Bearbeitungsfenster geankert" & vbCrLf & "Diese Taste drücken um den Anker vom Bearbeitungsfenster zu lösen")
                    ' This is one of a pair with NowTheDialogIsDocked above, with the same
                    ' two-line structure of state and then action.
                    rwS.AddResource("ToolStripButtonVisible_NowTheDialogIsUndocked", "Jetzt ist der Dialog frei beweglich" & vbCrLf & "Diese Taste drücken um einen Anker auf das Bearbeitungsfenster zu setzen")

                    'Einrichten Topmost
                    rwS.AddResource("TopMost_ToolStripButton.ToolTipText.Enabled", "Topmost ist aktiv")
                    ' The Topmost keys contain dots. They are still plain names, matched character
                    ' for character by Read_ResX.
                    rwS.AddResource("TopMost_ToolStripButton.ToolTipText.Disabled", "Topmost ist nicht aktiv")
                    ' The Topmost menu texts end in .Text, while the tooltip keys above end in
                    ' .ToolTipText.Enabled and .ToolTipText.Disabled. All four are flat names with
                    ' no hierarchy behind the dots.
                    rwS.AddResource("TopmostEnabled_ToolStripMenuItem.Text", "Topmost aktivieren")
                    ' Disable counterpart of the line above. Each state has its own key, so a
                    ' lookup chooses the text by picking the key.
                    rwS.AddResource("TopmostDisabled_ToolStripMenuItem.Text", "Topmost deaktivieren")

                    'frmMainHauptdialog
                    ' -------------  
                    rwS.AddResource("frmMainmnuSetupItemImportVisibleInvisible", "Sichtbar/Unsichtbar")
                    ' Status text for the visible/invisible menu entry. Its key is the menu key
                    ' plus StatusBar, the suffix pattern the other menu keys above use.
                    rwS.AddResource("frmMainmnuSetupItemImportVisibleInvisibleStatusBar", "Der Import erfolgt sichtbar/unsichtbar")
                    ' The two checkbox texts repeat the speed trade-off with comparatives,
                    ' schneller and langsamer. The English block uses faster and slower.
                    rwS.AddResource("cbxImportInvisibleText", "Unsichtbar (schneller)")
                    ' Visible counterpart of the text above. The two keys differ only by the In in
                    ' their names.
                    rwS.AddResource("cbxImportVisibleText", "Sichtbar (langsamer)")
                    ' A single-line instruction with no vbCrLf. Any wrapping is left to whatever
                    ' displays it.
                    rwS.AddResource("tbx1pnlImportVisibleInvisibleText", "Bitte wählen Sie, ob PC-DMIS während des Einlesens der AUDIPLAN/PMP Elemente sichtbar oder unsichtbar ist.")

                    'Einrichten frmMainHauptdialog
                    ' ------------- 
                    rwS.AddResource("ComboPCDLabelsItem1AmProgrammende", "Programmende")
                    ' Tooltip for the label combo. Only Item1 has a key,
                    ' ComboPCDLabelsItem1AmProgrammende, so no other item text of that combo is in
                    ' this file.
                    rwS.AddResource("ComboPCDLabelsTooltip", "PC-DMIS Sprungmarke ab der die AUDIPLAN/PMP Elemente eingefügt werden")

                    ' Texts of the cbx keys in this section end with a question mark. The lbl
                    ' texts end without one or with a colon.
                    rwS.AddResource("cbxMessprinzipienZurElementerkennungText", "VW Regeln zur Elementerkennung?")
                    ' Each cbx Text key has a Tooltip key with the same stem. Renaming a stem
                    ' means renaming both keys in both blocks.
                    rwS.AddResource("cbxMessprinzipienZurElementerkennungTooltip", "Benutzt die VW Regeln zur Elementerkennung (Elementname)")

                    ' The five lbl...kennung pairs below share one layout: a short label, and a
                    ' tooltip naming the string used to detect that feature type.
                    rwS.AddResource("lblLanglochErkennungText", "Langlochkennung")
                    ' Tooltip wording: Definition des Strings für die, then the type, then
                    ' -Erkennung. The following four tooltips change only the type word.
                    rwS.AddResource("lblLanglochErkennungTooltip", "Definition des Strings für die Langloch-Erkennung")

                    ' The stem lblVierkantlochkenung is used exactly as written. The English block
                    ' repeats the identical stem, and a lookup must use it unchanged.
                    rwS.AddResource("lblVierkantlochkenungText", "Vierkantlochkenung")
                    rwS.AddResource("lblVierkantlochkenungTooltip", "Definition des Strings für die Vierkantloch-Erkennung")

                    ' Sonderloch in the label and Spezialloch in the tooltip are separate words in
                    ' two entries. Each entry returns only its own text.
                    rwS.AddResource("lblSonderlochkennungText", "Sonderlochkennung")
                    rwS.AddResource("lblSonderlochkennungTooltip", "Definition des Strings für die Spezialloch-Erkennung")

                    ' The Beschnitt label pairs with a tooltip that speaks of Beschnittpunkt
                    ' detection. The English texts call it edge point.
                    rwS.AddResource("lblBeschnittkennungText", "Beschnittkennung")
                    rwS.AddResource("lblBeschnittkennungTooltip", "Definition des Strings für die Beschnittpunkt-Erkennung")

                    ' Last of the five detection pairs. The properties helper stores another set
                    ' of detection texts under Displayname_ElementtypErkennung_Kreis and related
                    ' keys.
                    rwS.AddResource("lblKreiskennungText", "Kreiskennung")
                    rwS.AddResource("lblKreiskennungTooltip", "Definition des Strings für die Kreis-Erkennung")

                    ' Checkbox text and tooltip for the automatic hole search. The Suchabstand and
                    ' Durchmesser pairs that follow hold the texts for the distance and diameter
                    ' settings of the same search.
                    rwS.AddResource("cbxAutoKreissucheText", "Automatische Kreissuche?")
                    ' The tooltip joins two verbs with a slash, Aktiviert/Deaktiviert. The slash
                    ' is an ordinary character in the stored text.
                    rwS.AddResource("cbxAutoKreissucheTooltip", "Aktiviert/Deaktiviert die automatische Elementsuche für die Lochmessung")

                    ' The colon is part of the stored label and comes back from Read_ResX together
                    ' with the word.
                    rwS.AddResource("lblSuchabstandText", "Suchabstand:")
                    ' One-line tooltip. The distance it refers to has no unit in either language.
                    rwS.AddResource("lblSuchabstandTooltip", "Suchabstand für die Lochmessungen")

                    ' Label with a colon, like Suchabstand:. Its tooltip on the next line is the
                    ' only two-line tooltip in this settings section apart from the BTA one.
                    rwS.AddResource("lblDurchmesserText", "Durchmesser:")
                    ' Two lines joined by one vbCrLf. The second line, in parentheses, states what
                    ' happens below the diameter given in the first.
                    rwS.AddResource("lblDurchmesserTooltip", "Max. Lochdurchmensser für die Elementsuche bei der Lochmessung" & vbCrLf & "(für kleinere Durchmesser findet keine Elementsuche statt)")

                    ' The text has a space before the question mark, and the stored value keeps it
                    ' exactly.
                    rwS.AddResource("cbxERuleverwendenText", "E-Rule verwenden ?")
                    ' The E-Rule tooltip uses the same Aktiviert/Deaktiviert opening as the
                    ' hole-search tooltip.
                    rwS.AddResource("cbxERuleverwendenTooltip", "Aktiviert/Deaktiviert die AUDIPLAN/PMP E-Rules")

                    ' Same space-before-question-mark form as the E-Rule text.
                    rwS.AddResource("cbxPositionstoleranzverwendenText", "Positionstoleranz verwenden ?")
                    ' One-line tooltip for the position tolerance checkbox. The matching property
                    ' texts are Displayname_PositionJaNein and Description_PositionJaNein.
                    rwS.AddResource("cbxPositionstoleranzverwendenTooltip", "Aktiviert/Deaktiviert die Verwendung von Positionstoleranzen")

                    ' The text for this checkbox is one line. Its tooltip, written next, is the
                    ' five-line text.
                    rwS.AddResource("cbxBTAAusrichtungerzeugenText", "BTA Ausrichtung erzeugen?")
                    ' This tooltip runs over five lines joined with vbCrLf. The English text for
                    ' this key also has five lines.
                    rwS.AddResource("cbxBTAAusrichtungerzeugenTooltip", "Mit dieser Funktion wird die Hauptausrichtung erzeugt." & vbCrLf &
                                                                        "Alle in AUDIPLAN/PMP definierten Haupt-RPS-Elemente werden verwendet," & vbCrLf &
                                                                        "sie müssen am Programmanfang stehen! Erst dann werden die übrigen" & vbCrLf &
                                                                        "Features erzeugt. Ausgenommen sind die ersten 3 BTA-Punkte (2 bei Kreis und Punkt)," & vbCrLf &
                                                                        "wenn der entsprechende Schalter (Häckchen) an ist!")

                    ' The 321 entries below (Ausrichtname, Iterationen, Toleranz and Zielradius)
                    ' each keep the lbl...Text and lbl...Tooltip pattern with the same stem in
                    ' both languages.
                    rwS.AddResource("cbxAUDIPLAN321AusrichtungerzeugenText", "AUDIPLAN/PMP 3-2-1 Ausrichtung erzeugen ?")
                    ' Tooltip for the 321 switch. The four lbl pairs that follow describe the
                    ' values used by that alignment.
                    rwS.AddResource("cbxAUDIPLAN321AusrichtungerzeugenTooltip", "Aktiviert/Deaktiviert die Erstellung einer AUDIPLAN/PMP 3-2-1 Ausrichtung")

                    ' Label for the alignment name. The property text for the same setting is
                    ' Displayname_NameAusrichtung.
                    rwS.AddResource("lblAUDIPLAN321AusrichtnameText", "Ausrichtname")
                    ' One-line tooltip naming what the field holds.
                    rwS.AddResource("lblAUDIPLAN321AusrichtnameTooltip", "Name der AUDIPLAN/PMP 3-2-1 Ausrichtung")

                    ' Iterationen label. Its tooltip calls the value a maximum, so the entered
                    ' number is an upper bound on iterations.
                    rwS.AddResource("lblAUDIPLAN321IterationenText", "Iterationen")
                    ' The tooltip says maximale Anzahl. The property description
                    ' Description_AnzahlDerIterationen uses the same idea with Wiederholschleifen.
                    rwS.AddResource("lblAUDIPLAN321IterationenTooltip", "Maximale Anzahl der Iterationen für die AUDIPLAN/PMP 3-2-1 Ausrichtung")

                    ' Toleranz label for the 321 alignment. The English tooltip adds a qualifier
                    ' that the German one lacks.
                    rwS.AddResource("lblAUDIPLAN321ToleranzText", "Toleranz")
                    ' One-line tooltip. The property description Description_Toleranz calls the
                    ' same value an Abbruchkriterium.
                    rwS.AddResource("lblAUDIPLAN321ToleranzTooltip", "Toleranz der AUDIPLAN/PMP 3-2-1 Ausrichtung")

                    ' Zielradius label, the last of the four 321 value pairs.
                    rwS.AddResource("lblAUDIPLAN321ZielradiusText", "Zielradius")
                    ' One-line tooltip. Description_Zielradius in the properties helper calls the
                    ' value an Abbruchkriterium.
                    rwS.AddResource("lblAUDIPLAN321ZielradiusTooltip", "Zielradius für die AUDIPLAN/PMP 3-2-1 Ausrichtung")

                    ' Text key for the tip-command checkbox. Its stem cbxTasteraufrufEinfügen is
                    ' matched character for character, including the lower-case a.
                    rwS.AddResource("cbxTasteraufrufEinfügenText", "Tasteraufruf einfügen?")
                    ' Tooltip with the same stem as the text above. The ü in Einfügen is part of
                    ' the key.
                    rwS.AddResource("cbxTasteraufrufEinfügenTooltip", "Tasteraufruf vor jedem Messelement einfügen")

                    ' Text key for the two-arm checkbox. The stem cbxZweiarmProgramm has a
                    ' lower-case a after Zwei.
                    rwS.AddResource("cbxZweiarmProgrammText", "Zweiarm Programm erstellen?")
                    ' The text names +Y/-Y in parentheses. Description_ZweiarmProgrammJaNein in
                    ' the properties helper states the sign rule in full.
                    rwS.AddResource("cbxZweiarmProgrammTooltip", "Erstellt ein zweiarm Messprogramm (+Y/-Y) für Doppelständer")

                    'frmMainSprache
                    ' -------------  
                    rwS.AddResource("frmSelectLanguageText", "&Sprache")
                    ' The frmSelectLanguage keys put an underscore between form and control name,
                    ' while frmSelectLanguageText has none. Each name is matched as written.
                    rwS.AddResource("frmSelectLanguage_fraSelect", "Wählen Sie Ihre Sprache")
                    ' The option labels repeat the words of Deutsch_ToolStripMenuItem_Text and
                    ' Englisch_ToolStripMenuItem_Text under different keys.
                    rwS.AddResource("frmSelectLanguage_optGerman", "Deutsch")
                    ' English option label, Englisch in this file and English in the other.
                    rwS.AddResource("frmSelectLanguage_optEnglish", "Englisch")
                    ' Ok is the same text in both files.
                    rwS.AddResource("frmSelectLanguage_cmdOk", "Ok")

                    'frmMainMnuView
                    ' ------------- 
                    rwS.AddResource("frmMainMnuView", "&Ansicht")
                    'Ansicht Statusleiste 
                    rwS.AddResource("frmMainMnuViewItemStatusBar", "Statusleiste")
                    ' The key ends in StatusBar twice: once as the item name and once as the
                    ' status-text suffix. A lookup must use the full doubled name.
                    rwS.AddResource("frmMainMnuViewItemStatusBarStatusBar", "Anzeige der Statusleiste Ein/Aus")

                    ' frmMainHilfe,händisch de-DE eingefügt
                    ' -------------
                    rwS.AddResource("frmMainMnuHelp", "&Hilfe")
                    ' Single quotes inside the double-quoted literal are ordinary characters and
                    ' are stored as they stand.
                    rwS.AddResource("frmMainMnuHelpStatusBar", "Anzeige des 'Info über' Dialogs")

                    ' Menu item for the introduction. Its status text is the key with StatusBar
                    ' appended, written on the next line.
                    rwS.AddResource("frmMainmnuHelpMsgBox", "Einleitung")
                    ' Status text paired with frmMainmnuHelpMsgBox. The lower-case mnu in the stem
                    ' differs from the frmMainMnuHelp keys above, and lookups keep that
                    ' difference.
                    rwS.AddResource("frmMainmnuHelpMsgBoxStatusBar", "Anzeige der Einleitung")

                    ' The three dots at the end are part of the stored menu text in both
                    ' languages.
                    rwS.AddResource("frmMainmnuHelpAbout", "Über AUDIPLAN/PMP Konverter...")
                    ' Status text for the About item. The stem again uses lower-case mnu.
                    rwS.AddResource("frmMainmnuHelpAboutStatusBar", "Informationen zum AUDIPLAN/PMP Konverter")

                    ' Product label text. The spaces around the slash differ from the frmMainText
                    ' value, and each key returns its own spelling.
                    rwS.AddResource("frmSlashlblProductText", "AUDIPLAN / PMP Konverter")
                    ' The label ends in a colon, so text shown after it reads as its value.
                    rwS.AddResource("frmSlashlblProductIdText", "Produktnummer:")
                    ' Same colon convention as the product number label above.
                    rwS.AddResource("frmSlashlblLicensedToText", "Lizenziert für:")

                    ' In the German block this key is written before the form title, and in the
                    ' English block after the buttons. Order inside the file does not affect
                    ' lookups, which match by key.
                    rwS.AddResource("frmSelectPMPFeatureslblEinfügenAbText", "Einfügen nach:")
                    ' Form title for the feature selection. The Button keys that follow share the
                    ' frmSelectPMPFeatures prefix.
                    rwS.AddResource("frmSelectPMPFeaturesText", "AUDIPLAN/PMP Elemente auswählen")
                    ' Create button text. Its English counterpart is longer, so the two languages
                    ' need different widths if the text is shown in full.
                    rwS.AddResource("frmSelectPMPFeaturesButtonCreateText", "Erstellen")
                    ' Abbruch is stored here under its own key, separate from btn_Cancel.Text in
                    ' the helpers, though the wording is the same.
                    rwS.AddResource("frmSelectPMPFeaturesButtonCancel", "Abbruch")
                    ' Tooltip for the search button. The search dialog itself is localized in
                    ' LocalizeTheSearchForDialog.
                    rwS.AddResource("ToolStripButton_SearchFeature_ToolTipText", "Nach einem Element suchen")

                    ' This filter has 3 "|" characters, giving two entries: INS files (*.ins) and
                    ' all files (*.*). The English text at odlgImportSOL_Filter keeps the same
                    ' patterns in the same order.
                    rwS.AddResource("odlgImportSOL_Filter", "INS Dateien (*.ins)|*.ins|Alle Dateien (*.*)|*.*")
                    ' Title key for the dialog whose filter is odlgImportSOL_Filter just above.
                    ' Both share the odlgImportSOL_ prefix.
                    rwS.AddResource("odlgImportSOL_Title", "Auswahl der INS Datei")

                    'Zelle und Zeile in dGrid frmMainHauptdialogtextViews
                    ' -------------  
                    rwS.AddResource("dgvRMEASFehler_KeinElementReferenziertAufMich", "Diese Element ist als RMEAS Element gekennzeichnet." & vbCrLf &
                                                                                                                    vbCrLf &
                                                                                                                    "In der AUDIPLAN/PMP Liste ist kein Element mit einer Referenz vorhanden" & vbCrLf &
                                                                                                                    "Bitte überprüfen Sie die Referenzen in der INS Datei.")

                    ' This German text is three lines: a fixed first line, an empty line, and the
                    ' specific reason.
                    rwS.AddResource("dgvRMEASFehler_DasGesuchteRMEASElementIstNichtVorhanden", "Diese Element ist als RMEAS Element gekennzeichnet." & vbCrLf &
                                                                                                                    vbCrLf &
                                                                                                                    "Das Referenzelement ist nicht vorhanden")
                    ' The _G key keeps the layout of the two dgvRMEASFehler texts above: a first
                    ' line, an empty line, then the reason.
                    rwS.AddResource("dgvRMEASFehler_FehlerZwischenRMEASElementen_G", "This feature is marked as RMEAS feature." & vbCrLf &
                                                                                                                        vbCrLf &
                                                                                                                         "Es besteht ein Konflikt in der Referenz zwischen den Elementen")

                    'Globale Merker
                    ' ------------- 
                    rwS.AddResource("msgLeseMessprogrammBefehl", "Lese Messprogramm - Befehl")
                    ' This is a bare word with no placeholder, like msgModEinlesenVon and
                    ' LBL.Text. Its English counterpart is "of".
                    rwS.AddResource("msgLeseMessprogrammBefehl_Von", "von")

                    ' Each of these alignment messages ends with two line breaks. When several are
                    ' appended one after another, a blank line separates them.
                    rwS.AddResource("msgNotEnoughLevelFeatures", "Nicht genügend F Elemente für die 321 Ausrichtung (3-Raum)" & vbCrLf &
                                                                "Bitte die Anzahl der F Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Counterpart of msgNotEnoughLevelFeatures for H features. That one names
                    ' (3-Raum) and this one (2-Ebene), matching the first two digits of 321.
                    rwS.AddResource("msgNotEnoughRotateFeatures", "Nicht genügend H Elemente für die 321 Ausrichtung (2-Ebene)" & vbCrLf &
                                                                "Bitte die Anzahl der H Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Six equals 3 + 2 + 1, the sum of the digits in 321, which is the count the
                    ' text demands. Both too few and too many are covered by the one message.
                    rwS.AddResource("msgNotEnoughHauptaufnahmepunkte", "Nicht genügend oder zuviele Hauptaufnahmepunkte für die 321 Ausrichtung (genau 6 sind erforderlich)." & vbCrLf &
                                                                 "Bitte die Anzahl der Hautaufnahmepunkte in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' The three Enough...ButAlsoOthers texts name their own axis and then the
                    ' other two in cyclic order: Fx names Fy and Fz, Fy names Fz and Fx, Fz names
                    ' Fx and Fy.
                    rwS.AddResource("msgEnoughFxFeaturesButAlsoOthers", "Genügend Fx Elemente aber auch einige in Fy and Fz." & vbCrLf &
                                                                    "Bitte die Fx Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Fy variant of the same message. Its second line repeats the axis name from
                    ' the first.
                    rwS.AddResource("msgEnoughFyFeaturesButAlsoOthers", "Genügend Fy Elemente aber auch einige in Fz and Fx." & vbCrLf &
                                                                    "Bitte die Fy Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Fz variant. With the two above, each F axis has exactly one message of this
                    ' kind.
                    rwS.AddResource("msgEnoughFzFeaturesButAlsoOthers", "Genügend Fz Elemente aber auch einige in Fx and Fy." & vbCrLf &
                                                                    "Bitte die Fz Elemente in der INS Datei prüfen" & vbCrLf & vbCrLf)
                    ' The H variants say keine, the opposite of the auch einige in the F variants
                    ' above. The axis order follows the same cycle.
                    rwS.AddResource("msgEnoughHxFeaturesButNoOthers", "Genügend Hx Elemente aber keine in Hy or Hz." & vbCrLf &
                                                                  "Bitte die Hx Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Hy variant. As with Hx, the other two axes are named in cyclic order, Hz
                    ' then Hx.
                    rwS.AddResource("msgEnoughHyFeaturesButNoOthers", "Genügend Hy Elemente aber keine in Hz or Hx." & vbCrLf &
                                                                  "Bitte die Hy Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Hz variant, naming Hx then Hy.
                    rwS.AddResource("msgEnoughHzFeaturesButNoOthers", "Genügend Hz Elemente aber keine in Hx or Hy." & vbCrLf &
                                                                  "Bitte die Hz Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' General H count message, with no axis named. Its second line matches that of
                    ' msgNotEnoughRotateFeatures word for word.
                    rwS.AddResource("msgInvalidNumberOfHFeatures", "Ungültige Anzahl von H Elementen für die 321 Ausrichtung." & vbCrLf &
                                                                  "Bitte die Anzahl der H Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' Raised when F and H share an axis. The second line names both kinds, unlike
                    ' the single-kind messages above.
                    rwS.AddResource("msgAxisForFAndHAreIdenitical", "Die Achsen für F und H Elemente für die 321 Ausrichtung sind gleich." & vbCrLf &
                                                                  "Bitte die F und H Elemente in der INS Datei prüfen." & vbCrLf & vbCrLf)
                    ' This heading ends with one line break, so appended text starts on a new
                    ' line. The English heading ends with two, so the gap before the first
                    ' appended text differs between the languages.
                    rwS.AddResource("msgErrorInAlignmentVerification_ShowsTheseErrors", "Die Überprüfung der 321 Ausrichtelemente zeigt folgende Fehler:" & vbCrLf)
                    ' A one-line sentence without trailing line breaks, unlike the alignment
                    ' messages above.
                    rwS.AddResource("msgErrorInAlignmentVerification_DieAusrichtungIstFehlerhaft", "Die Ausrichtung ist fehlerhaft. Bitte überprüfen Sie die INS Datei")
                    ' Ends in a hyphen and a space, so text appended directly after it stays
                    ' separated from the heading.
                    rwS.AddResource("msgErrorInAlignmentVerification_ERROR321", "FEHLER in 321 Ausrichtung- ")
                    ' One line naming all three parts, Level, Rotate and Origin, in one message.
                    rwS.AddResource("msgErrorInAlignmentVerification_ERRORNotEnoughLevelRotateOriginFeatures", "Nicht genügend Elemente für Level, Rotate oder Origin")

                    ' Caption paired with msgNoIPDFileDefine, written next. Both keys share that
                    ' stem.
                    rwS.AddResource("msgNoIPDFileDefineCaption", "Keine AUDIPLAN/PMP Standard-Techologiedatei vorhanden")
                    ' Worked layout: one heading line, an empty line from the doubled vbCrLf, then
                    ' four lines of explanation, six lines in all. The English text for this key
                    ' also has six.
                    rwS.AddResource("msgNoIPDFileDefine", "Die AUDIPLAN/PMP Standard-Technologiedatei fehlt." & vbCrLf & vbCrLf &
                                              "Benutze das Einrichten Menü zum Erstellen einer AUDIPLAN/PMP" & vbCrLf &
                                              "Standarddatei. Der AUDIPLAN/PMP Konverter greift immer auf" & vbCrLf &
                                              "die Technologiedaten zu, die in der als Standard definierten" & vbCrLf &
                                              "Datei hinterlegt wurden.")
                    ' In each pair, the ...BeiElement text ends without punctuation so that
                    ' whatever follows reads as part of it. The shorter text stands on its own.
                    rwS.AddResource("msgModEinlesenZuWenigXParameterBeiElement", "Zu wenig X Parameter bei Element")
                    ' Each ...BeiElement key has a short twin without the suffix. The twin carries
                    ' the same sentence minus the trailing bei Element.
                    rwS.AddResource("msgModEinlesenZuWenigXParameter", "Zu wenig X Parameter")
                    ' Y pair, same pattern as X. Only the axis letter differs across the three
                    ' pairs.
                    rwS.AddResource("msgModEinlesenZuWenigYParameterBeiElement", "Zu wenig Y Parameter bei Element")
                    rwS.AddResource("msgModEinlesenZuWenigYParameter", "Zu wenig Y Parameter")
                    ' Z pair, the last of the three axis pairs.
                    rwS.AddResource("msgModEinlesenZuWenigZParameterBeiElement", "Zu wenig Z Parameter bei Element")
                    rwS.AddResource("msgModEinlesenZuWenigZParameter", "Zu wenig Z Parameter")
                    ' The element-type pair follows the BeiElement pattern. The suffixed text ends
                    ' with Element so the name can follow.
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürElementtypeBeiElement", "Zu wenig Parameter für Elementtyperkennung bei Element")
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürElementtype", "Zu wenig Parameter für Elementtyperkennung")
                    ' Tolerance-length pair. Its suffixed text is the longest of the BeiElement
                    ' group.
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürToleranzlängeBeiElement", "Zu wenig Parameter für Toleranzlänge und -status bei Element")
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürToleranzlänge", "Zu wenig Parameter für Toleranzlänge und -")
                    ' Offset pair. Same split: a suffixed text ending in Element, and a plain text
                    ' that stands alone.
                    rwS.AddResource("msgModEinlesenUnbekanntesFormatFürOffsetBeiElement", "Unbekanntes Format zur Ermittlung des Offsets bei Element")
                    ' The plain form ends in Offsets with no punctuation, like the other plain
                    ' twins.
                    rwS.AddResource("msgModEinlesenUnbekanntesFormatFürOffset", "Unbekanntes Format zur Ermittlung des Offsets")
                    ' This text starts in lower case and ends with "!". It reads only as the end
                    ' of a longer sentence, not on its own.
                    rwS.AddResource("msgModEinlesenWirdNichtErzeugt", "wird nicht erzeugt!")

                    ' Short fragments such as "Element" and "von" carry no placeholders. Any
                    ' sentence built from them keeps the same word order in both languages.
                    rwS.AddResource("msgModEinlesenElement", "Element")
                    ' The progress texts from here to msgAktuelleEinstellungenSpeichern are single
                    ' short phrases with no line breaks.
                    rwS.AddResource("msgModEinlesenFüllePMPElement", "Erstelle AUDIPLAN/PMP Elemente")
                    ' Progress phrase in the infinitive, Elementtyp ermitteln. The English side
                    ' uses an imperative, Examine.
                    rwS.AddResource("msgModFeatureTypErmitteln", "Elementtyp ermitteln")
                    ' Schreibe Element is singular. The English text uses the plural.
                    rwS.AddResource("msgModFeatureSchreiben", "Schreibe Element")
                    ' Same word as msgLeseMessprogrammBefehl_Von and LBL.Text, stored under a
                    ' third key. All three return of in English.
                    rwS.AddResource("msgModEinlesenVon", "von")
                    ' Phrase naming the INS file read step.
                    rwS.AddResource("msgModEinlesenImportINS", "Einlesen der INS Datei")
                    ' Search step phrase. The English counterpart uses the -ing form.
                    rwS.AddResource("msgModEinlesenSelektionDerPMPFeatures", "Suchen der AUDIPLAN/PMP Elemente")
                    rwS.AddResource("msgModEinlesenEinlesenIDPFürElementyp", "Einlesen IPD Technologiedatei")
                    ' Reading the open program is its own phrase, separate from
                    ' msgLeseMessprogrammBefehl.
                    rwS.AddResource("msgEinlesenDesAktuellenMessprogramms", "Einlesen des Messprogrammes")
                    ' Last of the progress phrases. The English text for this key is worded around
                    ' serializing.
                    rwS.AddResource("msgAktuelleEinstellungenSpeichern", "Aktuelle Einstellungen speichern")

                    ' The general E-Rule message is followed by five variants, one per letter X,
                    ' Y, Z, N and D. Each adds that the rule for that letter fits.
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivert", "E-Rule Schalter wurde aktiviert")
                    ' Each variant ends with (keine Ausgabe) stimmt. Only the single letter
                    ' differs between the five.
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürX", "E-Rule Schalter wurde aktiviert da die Regel für X (keine Ausgabe) stimmt.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürY", "E-Rule Schalter wurde aktiviert da die Regel für Y (keine Ausgabe) stimmt.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürZ", "E-Rule Schalter wurde aktiviert da die Regel für Z (keine Ausgabe) stimmt.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürN", "E-Rule Schalter wurde aktiviert da die Regel für N (keine Ausgabe) stimmt.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürD", "E-Rule Schalter wurde aktiviert da die Regel für D (keine Ausgabe) stimmt.")
                    ' The N-Toleranz pair keeps the BeiElement and plain split used by the
                    ' parameter messages above.
                    rwS.AddResource("msgModEinlesenKeineNToleranzBeiElement", "Keine N-Toleranz vorhanden bei Element")
                    ' Plain twin without bei Element.
                    rwS.AddResource("msgModEinlesenKeineNToleranz", "Keine N-Toleranz vorhanden")
                    ' Diameter-or-tolerance pair. The suffixed text again ends with Element.
                    rwS.AddResource("msgModEinlesenDurchmesserOderToleranzenFehlenBeiElement", "Durchmesser oder Toleranzen fehlen bei Element")
                    ' Plain twin of the line above.
                    rwS.AddResource("msgModEinlesenDurchmesserOderToleranzenFehlen", "Durchmesser oder Toleranzen fehlen")
                    ' Länge and Breite are joined by und/oder, and the slash is stored as written.
                    rwS.AddResource("msgModEinlesenToleranzFürLängeUndOderBreiteFehlenBeiElement", "Toleranz für Länge und/oder Breite fehlen bei Element")
                    ' Plain twin of the length and width message.
                    rwS.AddResource("msgModEinlesenToleranzFürLängeUndOderBreiteFehlen", "Toleranz für Länge und/oder Breite fehlen")

                    'PCD Fehlermeldungen
                    rwS.AddResource("msgPCDMISCaption", "AUDIPLAN/PMP Konverter")
                    ' This is a multi-paragraph message: vbCrLf & vbCrLf inserts an empty line
                    ' between paragraphs. The English text keeps the same paragraph breaks.
                    rwS.AddResource("msgPCDMISIsNotRunning", "PC-DMIS läuft nicht auf diesem Rechner." & vbCrLf & vbCrLf &
                                                        "Der AUDIPLAN-PMP Konverter benutzt die PC-DMIS Automation" & vbCrLf &
                                                        "und kann nicht ausgeführt werden ohne das PC-DMIS läuft." & vbCrLf & vbCrLf &
                                                        "Bitte starten Sie PC-DMIS.")
                    ' Six lines: heading, an empty line, then four lines with no further empty
                    ' line. The English text for this key puts an empty line before its last
                    ' sentence.
                    rwS.AddResource("msgPCDMISNoActivePP", "Kein aktives Messprogramm geöffnet." & vbCrLf & vbCrLf &
                                                        "Der AUDIPLAN-PMP Konverter benutzt die PC-DMIS Automation" & vbCrLf &
                                                        "und setzt voraus, dass ein Messprogramm geöffnet ist in das" & vbCrLf &
                                                        "geschrieben werden kann" & vbCrLf &
                                                        "Öffnen Sie ein Messprogramm.")
                    'modEinlesen
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmittelnCaption", "Fehler beim Ermitteln des Elementtyps")
                    ' This text ends with a colon, so whatever is appended after it reads as its
                    ' value.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_1", "Fehler beim Ermitteln des Elementyps für Element:")
                    ' Two-line hint for the same failure as _1. The numbered keys _1, _2 and _3
                    ' are separate entries that only share a stem.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_2", "Bitte überprüfen Sie die Einstellung für die Elementtyperkennung" & vbCrLf &
                                    "und die Elementbezeichungen in der INS Datei")
                    ' A one-line description of the same failure, without the colon of _1.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_3", "Fehler beim Ermitteln des Elementyps eines Elementes aus der INS File")

                    'modHauptfenster
                    rwS.AddResource("msgFehlerInDerElementliste", "Fehler in der AUDIPLAN/PMP Elementliste")
                    ' Three lines with an empty middle line. The text ends with a question, and
                    ' the key ends in WeiterJaNein.
                    rwS.AddResource("msgFehlerInDerElementverknüpfung_WeiterJaNein", "Fehler in den RMEAS Elementverküpfungen" & vbCrLf &
                                        vbCrLf &
                                        "Möchten Sie fortfahren?")
                    ' The Soap and plain settings dialogs each have an open title, a save title
                    ' and a filter text. The six keys differ only in the Soap part and the last
                    ' segment.
                    rwS.AddResource("AudiplanPropertiesSoapXML_OpenFileDialogTitle", "Öffnen einer Soap formatierte XMLDataAccess Datei mit AUDIPLAN/PMP Einstellungen")
                    ' Save title for the Soap form. Its plain counterpart is
                    ' AudiplanPropertiesXML_SaveFileDialogTitle below.
                    rwS.AddResource("AudiplanPropertiesSoapXML_SaveFileDialogTitle", "Speichern der AUDIPLAN/PMP Einstellungen in eine Soap formatiert XMLDataAccess Datei")
                    rwS.AddResource("AudiplanPropertiesSoapXML_SaveFileDialogFilter", "Audiplan/PMP Einstellungen")

                    ' Open title for the plain form. It drops the word Soap formatierte and is
                    ' otherwise parallel to the Soap title above.
                    rwS.AddResource("AudiplanPropertiesXML_OpenFileDialogTitle", "Öffnen einer XMLDataAccess Datei mit AUDIPLAN/PMP Einstellungen")
                    ' Save title for the plain form.
                    rwS.AddResource("AudiplanPropertiesXML_SaveFileDialogTitle", "Speichern der AUDIPLAN/PMP Einstellungen in eine XMLDataAccess Datei")
                    rwS.AddResource("AudiplanPropertiesXML_SaveFileDialogFilter", "Audiplan/PMP Einstellungen")

                    'modPCDINSHauptdialog
                    rwS.AddResource("Button_XMLDeserialize_Text", "XMLDataAccess Lesen aus Datei ...")
                    ' The German button texts use Lesen and Speichern for the plain form, and
                    ' Lesen and Schreiben for Soap. The English block uses Deserialize and
                    ' Serialize for all four.
                    rwS.AddResource("Button_XMLSerialize_Text", "XMLDataAccess Speichern in Datei ...")
                    ' Soap read button. The three dots mark all four buttons alike.
                    rwS.AddResource("Button_SoapXMLDeserialize_Text", "Soap formatiert Lesen aus Datei ...")
                    ' Soap write button, using Schreiben where the plain button says Speichern.
                    rwS.AddResource("Button_SoapXMLSerialize_Text", "Soap formatiert Schreiben in Datei ...")

                    'Category for Properties
                    rwS.AddResource("Category_PCDMIS", "Audiplan/PMP Einstellungen PC-DMIS")
                    ' The key contains a hyphen. Like the dots in other keys, it is a plain
                    ' character in the name and must be repeated exactly.
                    rwS.AddResource("Displayname_PC-DMISSichbarJaNein", "PC-DMIS sichtbar")
                    ' This description is three lines, a summary followed by one line each for
                    ' True and False. The English text for this key has the same three lines.
                    rwS.AddResource("Description_PC-DMISSichbarJaNein", "Hier wird festgelegt ob PC-DMIS beim Einlesen sichtbar ist oder nicht" & vbCrLf &
                                                                        "  -  True    der Import erfolgt langsam (abe sichtbar) " & vbCrLf &
                                                                        "  -  False    der Import erfolgt schnell (und nicht sichtbar)")

                    ' Wert and Vorher each end in a colon, so a value can follow them.
                    rwS.AddResource("PropertiesStatusTest_Wert", "Wert:")
                    ' Label for the earlier value, paired with Wert above.
                    rwS.AddResource("PropertiesStatusTest_Vorher", "Vorher:")

                    ' The Deserialization and Serialization groups each have four keys: Header,
                    ' Message, StatusOK and StatusFAILED. The status texts mark the result in
                    ' square brackets.
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_Header", "XMLDataAccess Deserialisieren")
                    ' One-line message under the header key.
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_Message", "Laden der Einstellungen aus einer XMLDataAccess Datei")
                    ' Success status. Spaces inside the brackets are part of the stored text, [ OK
                    ' ].
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_StatusOK", "Laden von XMLDataAccess Datei [ OK ]")
                    ' Failure status. It uses the same phrase as the success text, with only the
                    ' bracketed word changed.
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_StatusFAILED", "Laden von XMLDataAccess Datei [ FEHLER ]")

                    ' Header of the save group, parallel to the load header above.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_Header", "XMLDataAccess Serialisieren")
                    ' Message of the save group.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_Message", "Speichern der aktuellen Einstellungen in eine XMLDataAccess Datei")
                    ' Save success status in the same bracket form.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_StatusOK", "Speichern in XMLDataAccess Datei [ OK ]")
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_StatusFAILED", "Speichern in XMLDataAccess Datei [ FAILED ]")

                    ' The intro group has only a Header and a Message, with no status keys.
                    rwS.AddResource("PropertiesSetComment_AudiplanPMPIntro_Header", "Einstellungen")
                    ' One-line description of what the settings apply to.
                    rwS.AddResource("PropertiesSetComment_AudiplanPMPIntro_Message", "Einstellungen für das Einlesen einer INS Datei nach PC-DMIS")

                    ' These keys have no .Text suffix, so they are separate from the
                    ' ...ToolStripMenuItem.Text keys written by LocalizeTheUpdateThePPDialog. Both
                    ' sets coexist in the file with their own texts.
                    rwS.AddResource("CheckAll_ToolStripMenuItem", "Alle markieren")
                    rwS.AddResource("UncheckAll_ToolStripMenuItem", "Alle Markierungen aufheben")
                    ' Checks the selected rows. The uncheck counterpart follows on the next line.
                    rwS.AddResource("CheckSelected_ToolStripMenuItem", "Auswahl markieren")
                    rwS.AddResource("UncheckSelected_ToolStripMenuItem", "Markierung für Auswahl aufheben")
                    ' These two alignment keys have no .Text twin in the helpers. Only this block
                    ' defines them.
                    rwS.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem", "Nur Ausrichtung markieren")
                    ' Check everything except the alignment, the complement of the line above.
                    rwS.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem", "Alle außer Ausrichtung markieren")

                    ' The .Text and .Caption keys belong together as the text and title of one
                    ' message box. Both must exist in both languages.
                    rwS.AddResource("MessageBox_DoYouWantToCreateLocalAlignmentNamedWKS.Text", "Soll das lokale WKS Koordinatensystem erstellt werden?")
                    ' The Caption ends in a question mark like the Text, so title and body both
                    ' pose the question.
                    rwS.AddResource("MessageBox_DoYouWantToCreateLocalAlignmentNamedWKS.Caption", "Lokales Koordinatensystem WKS erstellen?")

                    ' This text ends without punctuation, so whatever follows it reads as the end
                    ' of the sentence.
                    rwS.AddResource("PCDComment_PleaseMoveTheProbeToTheCenterOf", "Fahre den Taster in die Lochmitte von")
                    ' The key LBL.Text holds just von. A lookup of it returns the same word as
                    ' msgModEinlesenVon.
                    rwS.AddResource("LBL.Text", "von")

                    ' The helpers write into the same open writer rwS, so all their keys share one
                    ' key space with each other and with the keys above. A helper key that equals
                    ' any other key in this file gives that key a second entry. The helpers must
                    ' run before rwS.Close, and the English block calls them in the same order.
                    Call LocalizeTheUpdateColorsDialog(rwS, "de")
                    ' Adds the update dialog's .Text-suffixed menu keys, and writes
                    ' btn_Cancel.Text again after LocalizeTheUpdateColorsDialog has already
                    ' written it.
                    Call LocalizeTheUpdateThePPDialog(rwS, "de")
                    ' Adds the search dialog texts, including btn_OK.Text, whose capital K makes
                    ' it a key distinct from btn_Ok.Text.
                    Call LocalizeTheSearchForDialog(rwS, "de")
                    ' Adds the compare-dialog texts and a second btn_Ok.Text. The helper's Nothing
                    ' check does not trigger here, since rwS was created with New in this case.
                    Call LocalizeTheComparePPAndINSFeatureDialog(rwS, "de")
                    ' Adds the contour-point texts and writes btn_UpdatePP.Text and
                    ' btn_Cancel.Text once more into this file.
                    Call LocalizeTheCollectTheVWContourPointsDialog(rwS, "de")
                    ' Adds four texts. None of their keys is written by any other helper or by the
                    ' block above.
                    Call LocalizeTheShowTheVWContourPointsDialog(rwS, "de")
                    ' Adds the property category, display name and description keys, including
                    ' both writes of Description_MerkmalID. Category_PCDMIS and the
                    ' PC-DMISSichbarJaNein texts are written above instead.
                    Call LocalizeTheAudiPlanProperties(rwS, "de")
                    ' Adds the duplicate-features dialog texts, with the DGV column header keys
                    ' and btn_Back.Text.
                    Call LocalizeTheDuplicateDeletedFeaturesDialog(rwS, "de")
                    ' Last helper before Close. It adds the three Comment_ keys.
                    Call Localize_PartProgramStrings_CSVConverter(rwS, "de")
                    ' Close completes the German file. All AddResource calls, including those in
                    ' the helpers above, must come before it, and the readers can parse the file
                    ' only once it is complete.
                    rwS.Close()
                ' The English block must carry the same keys as the German block, spelled
                ' identically including letter case, for lookups to find a text in both languages.
                Case "gb"
                    'English
                    ' ------------- 
                    rwS = New System.Resources.ResXResourceWriter(MakeRESX_gb)
                    'Hauptdialog
                    ' -------------  
                    rwS.AddResource("frmMainText", "AUDIPLAN/PMP Converter")

                    'Menu File 
                    ' ------------
                    rwS.AddResource("frmMainMnuFile", "&File")
                    'frmMainmnuFileItemImport
                    rwS.AddResource("frmMainMnuFileItemImport", "Import AUDIPLAN/PMP file")
                    ' Status text for the import item. The key keeps the Statusbar spelling with a
                    ' lower-case b, as in the German block.
                    rwS.AddResource("frmMainMnuFileItemImportStatusbar", "Imports an AUDIPLAN or PMP file to PC-DMIS")
                    ' This is the English counterpart of the German filter. It has one "|" and one
                    ' entry, with the same *.ins pattern.
                    rwS.AddResource("frmMainMnuFileItemImportodlgImportPMPFileFilter", "AUDIPLAN/PMP files (*.ins)|*.ins")
                    ' Title paired with the filter above under the same odlgImportPMPFile stem.
                    rwS.AddResource("frmMainMnuFileItemImportodlgImportPMPFileTitle", "Selection of the AUDIPLAN/PMP file")
                    ' Same text as in German, so this item reads the same in both languages.
                    rwS.AddResource("frmMainMnuFileItemExport", "IST Export")
                    'Exit
                    rwS.AddResource("frmMainMnuFileItemExit", "E&xit")
                    ' Status text for the exit item. The access key in E&xit is x, not the first
                    ' letter.
                    rwS.AddResource("frmMainMnuFileItemExitStatusBar", "Exit AUDIPLAN/PMP Converter")

                    ' The English block keeps German key names such as
                    ' Öffnen_ToolStripButton_Text. Only the values are translated.
                    rwS.AddResource("Öffnen_ToolStripButton_Text", "Open")
                    ' English tooltip for the open button.
                    rwS.AddResource("Öffnen_ToolStripButton_ToolTipText", "Imports a INS file")
                    ' This key is written again further down in the English block with a different
                    ' text. As in the German block, only one of the two can come back from
                    ' Read_ResX.
                    rwS.AddResource("IPD_ToolStripButton_ToolTipText", "Opens the PC-DMIS technology file (IPD)")

                    ' The English Visible and Invisible tooltips keep the slow and fast remark in
                    ' parentheses, mirroring langsam and schnell.
                    rwS.AddResource("Sichtbar_ToolStripMenuItem_Text", "Visible")
                    rwS.AddResource("Sichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS is visible during import (slow)")

                    ' Invisible counterpart, with the same key stems as in German.
                    rwS.AddResource("Unsichtbar_ToolStripMenuItem_Text", "Invisible")
                    rwS.AddResource("Unsichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS is invisible during import (fast)")

                    ' The anchor texts keep the German key stems AnkerSetzen and AnkerLösen,
                    ' umlaut included.
                    rwS.AddResource("AnkerSetzen_ToolStripMenuItem_Text", "Set anchor")
                    rwS.AddResource("AnkerSetzen_ToolStripMenuItem_ToolTipText", "The dialog sets an anchor to the PC-DMIS edit window")

                    ' Remove-anchor pair. Its tooltip is shorter than that of the set item.
                    rwS.AddResource("AnkerLösen_ToolStripMenuItem_Text", "Remove anchor")
                    rwS.AddResource("AnkerLösen_ToolStripMenuItem_ToolTipText", "Removes the anchor of the dialog")

                    ' As in German, the split button has only a tooltip entry.
                    rwS.AddResource("Config_ToolStripSplitButton_ToolTipText", "Configuration")
                    ' Import and Export end in a space and three dots, as Lesen and Speichern do
                    ' in German.
                    rwS.AddResource("Import_ToolStripMenuItem_Text", "Import ...")
                    rwS.AddResource("Import_ToolStripMenuItem_ToolTipText", "Import a configuration")

                    ' Export pair, parallel to Import above.
                    rwS.AddResource("Export_ToolStripMenuItem_Text", "Export ...")
                    rwS.AddResource("Export_ToolStripMenuItem_ToolTipText", "Export a configuration")

                    ' This is the second write of IPD_ToolStripButton_ToolTipText into the English
                    ' file. It pairs with the second German write of the same key.
                    rwS.AddResource("IPD_ToolStripButton_ToolTipText", "Selects the AUDIPLAN/PMP standard technology file")

                    ' German and English here are the English names of the two languages. The key
                    ' stems stay Deutsch and Englisch.
                    rwS.AddResource("Deutsch_ToolStripMenuItem_Text", "German")
                    rwS.AddResource("Englisch_ToolStripMenuItem_Text", "English")
                    ' Same wording as frmMainMnuSetupItemSelectLanguageStatusBar below, under a
                    ' separate key.
                    rwS.AddResource("Sprache_ToolStripDropDownButton_ToolTipText", "Selects the language of the user interface")

                    ' Group-on menu text. The off text on the next line adds Don't.
                    rwS.AddResource("GruppierenEin_ToolStripMenuItem", "Group features")
                    rwS.AddResource("GruppierenAus_ToolStripMenuItem", "Don't Group features")
                    ' The English text is broken into two lines with vbCrLf, as the German text
                    ' is.
                    rwS.AddResource("GruppierenEin_ToolStripDropDownButton_ToolTipText", "The AUDIPLAN/PMP feature will" & vbCrLf &
                                                                                            "be grouped in feature groups")
                    ' Two lines, matching the German tooltip. The first line ends with will not,
                    ' where the on text ends with will.
                    rwS.AddResource("GruppierenAus_ToolStripDropDownButton_ToolTipText", "The AUDIPLAN/PMP feature will not" & vbCrLf &
                                                                                             "be grouped in feature groups")
                    'frmMain Einrichten
                    ' ------------- 
                    rwS.AddResource("frmMainMnuSetup", "&Setup")

                    'Einrichten Sprache
                    rwS.AddResource("frmMainMnuSetupItemSelectLanguage", "Language")
                    ' Same sentence as the language drop-down tooltip above.
                    rwS.AddResource("frmMainMnuSetupItemSelectLanguageStatusBar", "Selects the language of the user interface")

                    'Einrichten Import Defaults
                    rwS.AddResource("frmMainmnuSetupItemImportDefaults", "Technology File")

                    'Einrichten Visible/Unvisible
                    rwS.AddResource("ToolStripButtonVisible_NowPCDIsInVisible", "Now PC-DMIS is invisible during feature import (fast)" & vbCrLf &
                                                                                "Check this button to make PC-DMIS visible")
                    ' Two lines like the German: the current state, then what the button does.
                    ' Here the verbs are Check and Uncheck.
                    rwS.AddResource("ToolStripButtonVisible_NowPCDIsVisible", "Now PC-DMIS is visible during feature import (slow)" & vbCrLf &
                                                                              "Uncheck this button to make PC-DMIS invisible")

                    'Einrichten Docked / UnDocked
                    rwS.AddResource("ToolStripButtonVisible_NowTheDialogIsDocked", "Now this dialog is docked to the PC-DMIS edit window" & vbCrLf &
                                                                                   "Uncheck this button to undock the dialog from the edit window")
                    ' Undocked state text. It starts with the same Now this dialog as the docked
                    ' text above.
                    rwS.AddResource("ToolStripButtonVisible_NowTheDialogIsUndocked", "Now this dialog is undocked" & vbCrLf &
                                                                                    "Check this button to dock the dialog to the PC-DMIS edit window")

                    'Einrichten Topmost
                    rwS.AddResource("TopMost_ToolStripButton.ToolTipText.Enabled", "Topmost is enabled")
                    ' Disabled tooltip, parallel to the Enabled one above.
                    rwS.AddResource("TopMost_ToolStripButton.ToolTipText.Disabled", "Topmost is disabled")
                    ' English Topmost menu texts put the verb first, Enable and Disable.
                    rwS.AddResource("TopmostEnabled_ToolStripMenuItem.Text", "Enable Topmost")
                    rwS.AddResource("TopmostDisabled_ToolStripMenuItem.Text", "Disable Topmost")

                    'frmMainHauptdialog
                    ' -------------  
                    rwS.AddResource("frmMainmnuSetupItemImportVisibleInvisible", "Visible/Invisible")
                    ' Status text for the visible/invisible menu entry.
                    rwS.AddResource("frmMainmnuSetupItemImportVisibleInvisibleStatusBar", "Selects if the feature Import is visible/invisible")
                    ' Invisible checkbox text with the comparative faster.
                    rwS.AddResource("cbxImportInvisibleText", "Invisible (faster)")
                    ' Visible checkbox text with slower.
                    rwS.AddResource("cbxImportVisibleText", "Visible (slower)")
                    ' One-line instruction, like the German panel text.
                    rwS.AddResource("tbx1pnlImportVisibleInvisibleText", "Please select if PC-DMIS is visible or invisible durin the import of the AUDIPLAN/PMP features.")

                    'Einrichten frmMainHauptdialog
                    ' ------------- 
                    rwS.AddResource("ComboPCDLabelsItem1AmProgrammende", "End of program")
                    ' Label combo tooltip. The combo's only item text, End of program, is stored
                    ' under ComboPCDLabelsItem1AmProgrammende above.
                    rwS.AddResource("ComboPCDLabelsTooltip", "PC-DMIS Label from where the AUDIPLAN/PMP features are inserted")

                    ' The English text keeps the German term Messprinzipien. Only the rest is
                    ' translated.
                    rwS.AddResource("cbxMessprinzipienZurElementerkennungText", "VW Messprinzipien for feature recognition?")
                    rwS.AddResource("cbxMessprinzipienZurElementerkennungTooltip", "Uses the VW Messprinzipien for feature recognition (feature name)")

                    ' The English label names the slot type rather than a Kennung word. The key
                    ' stem lblLanglochErkennung is unchanged.
                    rwS.AddResource("lblLanglochErkennungText", "Round slot detection")
                    rwS.AddResource("lblLanglochErkennungTooltip", "Defines the string for the round slot detection")

                    ' The stem lblVierkantlochkenung is the same as in German, and only the value
                    ' is English.
                    rwS.AddResource("lblVierkantlochkenungText", "Square slot detection")
                    rwS.AddResource("lblVierkantlochkenungTooltip", "Defines the string for the square slot detection")

                    ' Special hole pair, same layout as the other detection pairs.
                    rwS.AddResource("lblSonderlochkennungText", "Special hole detection")
                    rwS.AddResource("lblSonderlochkennungTooltip", "Defines the string for the special hole detection")

                    ' The German Beschnitt is rendered as edge point in both label and tooltip.
                    rwS.AddResource("lblBeschnittkennungText", "Edge point detection")
                    rwS.AddResource("lblBeschnittkennungTooltip", "Defines the string for the edge point detection")

                    ' Circle pair, the last of the five detection pairs.
                    rwS.AddResource("lblKreiskennungText", "Circle detection")
                    rwS.AddResource("lblKreiskennungTooltip", "Defines the string for the circle detection")

                    ' A short question with a space before the question mark, stored as written.
                    rwS.AddResource("cbxAutoKreissucheText", "Search holes ?")
                    rwS.AddResource("cbxAutoKreissucheTooltip", "Activates/deactivates the search hole function for the hole measurements")

                    ' The colon stays at the end, as in Suchabstand:.
                    rwS.AddResource("lblSuchabstandText", "Distance:")
                    rwS.AddResource("lblSuchabstandTooltip", "Search distance for the hole measurements")

                    ' Diameter label with a colon, paired with the two-line tooltip below.
                    rwS.AddResource("lblDurchmesserText", "Diameter:")
                    ' Two lines, the second in parentheses, as in the German tooltip.
                    rwS.AddResource("lblDurchmesserTooltip", "Max. hole diameter for search hole measurements" & vbCrLf &
                                                             "(smaller holes will not get searched)")

                    ' A space before the question mark, as in the German E-Rule text.
                    rwS.AddResource("cbxERuleverwendenText", "Use E-rules ?")
                    rwS.AddResource("cbxERuleverwendenTooltip", "Activates/deactivates the use of the AUDIPLAN/PMP E-rules")

                    ' Position tolerance text. Unlike the E-Rule text, it has no space before the
                    ' question mark.
                    rwS.AddResource("cbxPositionstoleranzverwendenText", "Use position tolerances?")
                    rwS.AddResource("cbxPositionstoleranzverwendenTooltip", "Activates/deactivates the use of position tolerances")

                    ' Ends in a question mark like the German label.
                    rwS.AddResource("cbxBTAAusrichtungerzeugenText", "BTA alignment requested?")
                    ' Five lines joined by four vbCrLf, matching the five lines of the German
                    ' tooltip.
                    rwS.AddResource("cbxBTAAusrichtungerzeugenTooltip", "With this function the main alignment is created." & vbCrLf &
                                                                        "All in AUDIPLAN/PMP definined Main-RPS-features will be used," & vbCrLf &
                                                                        "These features have to be on top of the AUDIPLAN/PMP file! After the BTA alignment is" & vbCrLf &
                                                                        "done the other features are creates. Excluded are the first 3 BTA-points" & vbCrLf &
                                                                        "(2 if circle and point), if the box is checked!")

                    ' 321 switch text phrased as a question.
                    rwS.AddResource("cbxAUDIPLAN321AusrichtungerzeugenText", "Create an AUDIPLAN/PMP 3-2-1 Alignment?")
                    rwS.AddResource("cbxAUDIPLAN321AusrichtungerzeugenTooltip", "Activates/deactivates the creation of an AUDIPLAN/PMP 3-2-1 alignment")

                    ' Label for the alignment name, written as one word.
                    rwS.AddResource("lblAUDIPLAN321AusrichtnameText", "Alignmentname")
                    rwS.AddResource("lblAUDIPLAN321AusrichtnameTooltip", "Name of the AUDIPLAN/PMP 3-2-1 alignment")

                    ' Iterations label. The tooltip below calls the number a maximum.
                    rwS.AddResource("lblAUDIPLAN321IterationenText", "Iterations")
                    rwS.AddResource("lblAUDIPLAN321IterationenTooltip", "Maximum number of iterations for the AUDIPLAN/PMP 3-2-1 alignment")

                    ' Tolerance label. Its tooltip adds the word Fixturing.
                    rwS.AddResource("lblAUDIPLAN321ToleranzText", "Tolerance")
                    rwS.AddResource("lblAUDIPLAN321ToleranzTooltip", "Fixturing tolerance used in the AUDIPLAN/PMP 3-2-1 alignment")

                    ' Target radius pair, the last of the four 321 value pairs.
                    rwS.AddResource("lblAUDIPLAN321ZielradiusText", "Target radius")
                    rwS.AddResource("lblAUDIPLAN321ZielradiusTooltip", "Target radius used in the AUDIPLAN/PMP 3-2-1 alignment")

                    ' Text key for the tip-command checkbox, spelled cbxTasteraufrufEinfügenText
                    ' as in German.
                    rwS.AddResource("cbxTasteraufrufEinfügenText", "Insert tip command?")
                    rwS.AddResource("cbxTasterAufrufEinfügenTooltip", "Insert a tip command before each feature")

                    ' Text key for the two-arm checkbox, with the same stem spelling as the German
                    ' Text key.
                    rwS.AddResource("cbxZweiarmProgrammText", "Create a dual arm part program?")
                    rwS.AddResource("cbxZweiArmProgrammTooltip", "Creates a real dual arm part program(+Y/-Y)")

                    'frmMainSprache
                    ' -------------  
                    rwS.AddResource("frmSelectLanguageText", "Language")
                    ' Frame text of the language dialog.
                    rwS.AddResource("frmSelectLanguage_fraSelect", "Choose your language")
                    ' The option keys keep the German control names optGerman and optEnglish.
                    rwS.AddResource("frmSelectLanguage_optGerman", "German")
                    rwS.AddResource("frmSelectLanguage_optEnglish", "English")
                    rwS.AddResource("frmSelectLanguage_cmdOk", "Ok")

                    'frmMainMnuView
                    ' -------------
                    rwS.AddResource("frmMainMnuView", "&View")
                    'Ansicht Statusleiste 
                    rwS.AddResource("frmMainMnuViewItemStatusBar", "Status bar")
                    ' Status text of the status-bar toggle, under the key with StatusBar twice.
                    rwS.AddResource("frmMainMnuViewItemStatusBarStatusBar", "Toggle display of the status bar")

                    'frmMainHilfe
                    ' -------------
                    rwS.AddResource("frmMainMnuHelp", "&Help")
                    ' The help status text names the About dialog.
                    rwS.AddResource("frmMainMnuHelpStatusBar", "Display the About dialog box")

                    rwS.AddResource("frmMainmnuHelpMsgBox", "Indroduction")
                    rwS.AddResource("frmMainmnuHelpMsgBoxStatusBar", "Display the Indroduction")

                    ' About item with three dots, as in German.
                    rwS.AddResource("frmMainmnuHelpAbout", "About AUDIPLAN/PMP Converter...")
                    rwS.AddResource("frmMainmnuHelpAboutStatusBar", "Information about AUDIPLAN/PMP Converter")

                    ' Product label with spaced slash, the same spacing as the German label.
                    rwS.AddResource("frmSlashlblProductText", "AUDIPLAN / PMP Converter")
                    ' Ends in a colon, like the German Produktnummer: label.
                    rwS.AddResource("frmSlashlblProductIdText", "ProductName Id:")
                    ' Licensed-to label with a colon.
                    rwS.AddResource("frmSlashlblLicensedToText", "Licensed to:")

                    ' The English block writes the form title before the buttons and puts
                    ' lblEinfügenAbText last. Each key is still written once.
                    rwS.AddResource("frmSelectPMPFeaturesText", "AUDIPLAN/PMP feature selection")
                    ' Create button text, longer than the German Erstellen.
                    rwS.AddResource("frmSelectPMPFeaturesButtonCreateText", "Create part program")
                    rwS.AddResource("frmSelectPMPFeaturesButtonCancel", "Cancel")
                    ' Insert-at label with a colon, written here after the buttons.
                    rwS.AddResource("frmSelectPMPFeatureslblEinfügenAbText", "Insert at:")

                    ' Search button tooltip.
                    rwS.AddResource("ToolStripButton_SearchFeature_ToolTipText", "Search for a feature")
                    ' Title first and filter after, the reverse of the German order. Lookups are
                    ' by key, so the order has no effect.
                    rwS.AddResource("odlgImportSOL_Title", "Selection INS file")
                    ' Three "|" characters give two entries, matching the German filter entry for
                    ' entry.
                    rwS.AddResource("odlgImportSOL_Filter", "INS files (*.ins)|*.ins|All files (*.*)|*.*")

                    'Zelle und Zeile in dGrid frmMainHauptdialog
                    ' -------------  
                    rwS.AddResource("dgvRMEASFehler_KeinElementReferenziertAufMich", "This feature is marked as RMEAS feature." & vbCrLf &
                                                                                                                    vbCrLf &
                                                                                                                     "In the AUDIPLAN/PMP list is no feature that is linked to this feature" & vbCrLf &
                                                                                                                    "Please verify the references in your INS file")
                    ' Same three-part layout as the German text: first line, empty line, reason.
                    rwS.AddResource("dgvRMEASFehler_DasGesuchteRMEASElementIstNichtVorhanden", "This feature is marked as RMEAS feature." & vbCrLf &
                                                                                                                    vbCrLf &
                                                                                                                    "The reference feature in the AUDIPLAN/PMP list ist missing")

                    ' Third RMEAS text with the same opening line as the two above.
                    rwS.AddResource("dgvRMEASFehler_FehlerZwischenRMEASElementen_G", "This feature is marked as RMEAS feature." & vbCrLf &
                                                                                                                    vbCrLf &
                                                                                                                    "There's a reference problem between the two features")
                    'Globale Merker
                    ' -------------
                    rwS.AddResource("msgLeseMessprogrammBefehl", "Reading part program - Command")
                    ' English counterpart of von. It is the same word as msgModEinlesenVon and
                    ' LBL.Text in this file.
                    rwS.AddResource("msgLeseMessprogrammBefehl_Von", "of")

                    ' Two lines plus two trailing vbCrLf, like each German alignment message.
                    rwS.AddResource("msgNotEnoughLevelFeatures", "Not enough F features to build the 321 alignment (3-level)." & vbCrLf &
                                                                 "Please check the number of the F features in the INS file." & vbCrLf & vbCrLf)

                    ' H count message. It keeps (2-rotate) in parentheses where the German says
                    ' (2-Ebene).
                    rwS.AddResource("msgNotEnoughRotateFeatures", "Not enough H features to build the 321 alignment (2-rotate)." & vbCrLf &
                                                                  "Please check the number of the H featuresin the INS file." & vbCrLf & vbCrLf)
                    rwS.AddResource("msgNotEnoughHauptaufnahmepunkte", "Not enough or too many main fixture points to build the 321 alignment (exactly 6 are required)." & vbCrLf &
                                                                  "Please check the number of the H featuresin the INS file." & vbCrLf & vbCrLf)
                    ' The Fx, Fy and Fz texts keep the cyclic order of the other axes used in
                    ' German.
                    rwS.AddResource("msgEnoughFxFeaturesButAlsoOthers", "Enough Fx features but also some in Fy and Fz." & vbCrLf &
                                                                  "Please check the Fx features in the INS file." & vbCrLf & vbCrLf)
                    ' Fy variant, naming Fz and Fx.
                    rwS.AddResource("msgEnoughFyFeaturesButAlsoOthers", "Enough Fy features but also some in Fz and Fx." & vbCrLf &
                                                                  "Please check the Fy features in the INS file." & vbCrLf & vbCrLf)
                    ' Fz variant, naming Fx and Fy.
                    rwS.AddResource("msgEnoughFzFeaturesButAlsoOthers", "Enough Fz features but also some in Fx and Fy." & vbCrLf &
                                                                  "Please check the Fz features in the INS file." & vbCrLf & vbCrLf)
                    ' The Hx text names Hy or Hz, in the same order as the German.
                    rwS.AddResource("msgEnoughHxFeaturesButNoOthers", "Enough Hx features but none in Hy or Hz." & vbCrLf &
                                                                  "Please check the Hx features in the INS file." & vbCrLf & vbCrLf)
                    rwS.AddResource("msgEnoughHyFeaturesButNoOthers", "Enough Hy features but none in Hz or Hy." & vbCrLf &
                                                                  "Please check the Hy features in the INS file." & vbCrLf & vbCrLf)
                    ' Hz variant, naming Hx or Hy.
                    rwS.AddResource("msgEnoughHzFeaturesButNoOthers", "Enough Hz features but none in Hx or Hy." & vbCrLf &
                                                                  "Please check the Hz features in the INS file." & vbCrLf & vbCrLf)
                    ' General H count message with two trailing line breaks.
                    rwS.AddResource("msgInvalidNumberOfHFeatures", "Invalid number of H features for the 321 alignment." & vbCrLf &
                                                                  "Please check the number of the H features in the INS file." & vbCrLf & vbCrLf)
                    ' Axis conflict message. Its second line names both F and H.
                    rwS.AddResource("msgAxisForFAndHAreIdenitical", "Axis for F and H features for the 321 alignment are indentical." & vbCrLf &
                                                                  "Please check the F and H features in the INS file." & vbCrLf & vbCrLf)
                    ' This English heading ends with two line breaks, while the German one ends
                    ' with one.
                    rwS.AddResource("msgErrorInAlignmentVerification_ShowsTheseErrors", "The verification of the 321 alignment features indicate these errors:" & vbCrLf & vbCrLf)

                    ' One-line alignment failure sentence with no trailing line breaks.
                    rwS.AddResource("msgErrorInAlignmentVerification_DieAusrichtungIstFehlerhaft", "This alignment is invalid. Please modify the INS file")
                    ' Ends in a hyphen and a space, like the German FEHLER heading, so appended
                    ' text stays separated.
                    rwS.AddResource("msgErrorInAlignmentVerification_ERROR321", "ERROR in 321 alignment - ")
                    ' Ends with a full stop, while the German text for this key has none.
                    rwS.AddResource("msgErrorInAlignmentVerification_ERRORNotEnoughLevelRotateOriginFeatures", "Not Enough Feratures for Level, Rotate or Origin.")

                    ' Caption paired with msgNoIPDFileDefine below.
                    rwS.AddResource("msgNoIPDFileDefineCaption", "No AUDIPLAN/PMP standard technology file defined")
                    ' Six lines: heading, empty line, then four lines of explanation, as in
                    ' German.
                    rwS.AddResource("msgNoIPDFileDefine", "The AUDIPLAN/PMP standard technology file is missing." & vbCrLf & vbCrLf &
                                              "Please use the setup menu to create a AUDIPLAN/PMP" & vbCrLf &
                                              "standard technology file. The AUDIPLAN/PMP converter " & vbCrLf &
                                              "uses always the technology data that are defined in " & vbCrLf &
                                              "the default file.")
                    ' English BeiElement twin ends with at feature, so a name can follow.
                    rwS.AddResource("msgModEinlesenZuWenigXParameterBeiElement", "Not enough X parameters at feature")
                    ' Plain X twin.
                    rwS.AddResource("msgModEinlesenZuWenigXParameter", "Not enough X parameters")
                    ' Y pair, same pattern.
                    rwS.AddResource("msgModEinlesenZuWenigYParameterBeiElement", "Not enough Y parameters at feature")
                    rwS.AddResource("msgModEinlesenZuWenigYParameter", "Not enough Y parameters")
                    ' Z pair.
                    rwS.AddResource("msgModEinlesenZuWenigZParameterBeiElement", "Not enough Z parameters at feature")
                    rwS.AddResource("msgModEinlesenZuWenigZParameter", "Not enough Z parameters")
                    ' Element-type pair. The suffixed text ends with at feature.
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürElementtypeBeiElement", "Not enough parameters to detect the feature type at feature")
                    ' Plain element-type twin.
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürElementtype", "Not enough parameters to detect the feature type")
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürToleranzlängeBeiElement", "Not enough parameters for tolerance lenght and status at feature")
                    rwS.AddResource("msgModEinlesenZuWenigParameterFürToleranzlänge", "Not enough parameters for tolerance lenght and status")
                    ' Offset pair in the same suffixed and plain form.
                    rwS.AddResource("msgModEinlesenUnbekanntesFormatFürOffsetBeiElement", "Unknow format to detect offsets at feature")
                    rwS.AddResource("msgModEinlesenUnbekanntesFormatFürOffset", "Unknow format to detect offsets")
                    ' Lower-case start and a closing exclamation mark, matching the German
                    ' fragment.
                    rwS.AddResource("msgModEinlesenWirdNichtErzeugt", "will not be created!")

                    ' Bare word with a capital F. The helper key Feature stores it in lower case.
                    rwS.AddResource("msgModEinlesenElement", "Feature")
                    ' Progress phrase for filling features.
                    rwS.AddResource("msgModEinlesenFüllePMPElement", "Create AUDIPLAN/PMP feature")
                    ' Progress phrase for the type step.
                    rwS.AddResource("msgModFeatureTypErmitteln", "Examine the feature type")
                    ' Writing step, in the plural.
                    rwS.AddResource("msgModFeatureSchreiben", "Writing features")
                    ' Same word as msgLeseMessprogrammBefehl_Von.
                    rwS.AddResource("msgModEinlesenVon", "of")
                    ' Reading step for the INS file.
                    rwS.AddResource("msgModEinlesenImportINS", "Reading the INS file")
                    rwS.AddResource("msgModEinlesenSelektionDerPMPFeatures", "Searching the AUDIPLAN/PMP features")
                    rwS.AddResource("msgModEinlesenEinlesenIDPFürElementyp", "Reading the IDP technologie file")
                    ' Reading step for the open program.
                    rwS.AddResource("msgEinlesenDesAktuellenMessprogramms", "Reading the part program")
                    ' The stored text ends with a space after settings, and Read_ResX returns it
                    ' with that space.
                    rwS.AddResource("msgAktuelleEinstellungenSpeichern", "Serializing all settings ")

                    ' General E-Rule text. The five per-letter variants follow.
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivert", "E-Rule switch has been activated")
                    ' Each English variant ends in (no output) fits. Only the letter changes.
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürX", "The E-Rule switch has been activated because the rule for X (no output) fits.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürY", "The E-Rule switch has been activated because the rule for Y (no output) fits.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürZ", "The E-Rule switch has been activated because the rule for Z (no output) fits.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürN", "The E-Rule switch has been activated because the rule for N (no output) fits.")
                    rwS.AddResource("msgModEinlesenERuleSchalterWurdeAktivertDaDieRegelFürD", "The E-Rule switch has been activated because the rule for D (no output) fits.")
                    ' N tolerance pair. The suffixed text ends with for feature.
                    rwS.AddResource("msgModEinlesenKeineNToleranzBeiElement", "The N tolerance is missing for feature")
                    ' Plain N tolerance twin.
                    rwS.AddResource("msgModEinlesenKeineNToleranz", "The N tolerance is missing")
                    ' Diameter-or-tolerance pair, same suffix form.
                    rwS.AddResource("msgModEinlesenDurchmesserOderToleranzenFehlenBeiElement", "Diameter or tolerance are missing for feature")
                    rwS.AddResource("msgModEinlesenDurchmesserOderToleranzenFehlen", "Diameter or tolerance are missing")
                    ' Length and width pair. The slash in and/or is stored as written.
                    rwS.AddResource("msgModEinlesenToleranzFürLängeUndOderBreiteFehlenBeiElement", "Tolerance for length and/or width are missing for feature")
                    rwS.AddResource("msgModEinlesenToleranzFürLängeUndOderBreiteFehlen", "Tolerance for length and/or width are missing")

                    'PCD Fehlermeldungen
                    rwS.AddResource("msgPCDMISCaption", "AUDIPLAN/PMP converter")
                    ' Six lines with two empty lines, the same breaks as the German text.
                    rwS.AddResource("msgPCDMISIsNotRunning", "PC-DMIS is not running on this machine." & vbCrLf & vbCrLf &
                                                        "The AUDIPLAN-PMP converter is using PC-DMIS automation" & vbCrLf &
                                                        "and can not execute without having PC-DMIS running." & vbCrLf & vbCrLf &
                                                        "Start PC-DMIS first and try again.")
                    ' Six lines with an empty line after the heading and another before the last
                    ' sentence.
                    rwS.AddResource("msgPCDMISNoActivePP", "No active part program found." & vbCrLf & vbCrLf &
                                                        "The AUDIPLAN-PMP converter is using PC-DMIS automation" & vbCrLf &
                                                        "and expects that a part program is active to write to." & vbCrLf & vbCrLf &
                                                        "Open a part program and try again")
                    'modEinlesen
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmittelnCaption", "Error in detecting the feature type")
                    ' Ends in a colon like the German _1 text, so appended text reads as the
                    ' feature it concerns.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_1", "Error in detecting the feature type:")
                    ' Two lines, as in the German _2 text.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_2", "Please check the settings for the feature type recognizion" & vbCrLf &
                                                                             "and the feature name in the INS file")
                    ' One-line stand-alone description of the failure.
                    rwS.AddResource("msgAbbruchIn_subFeatureTypErmitteln_3", "Error in detecting the feature type of a feature from the INS file")

                    'modHauptfenster
                    rwS.AddResource("msgFehlerInDerElementliste", "Error in the AUDIPLAN/PMP feature list")
                    ' Three lines with an empty middle line, ending in a question.
                    rwS.AddResource("msgFehlerInDerElementverknüpfung_WeiterJaNein", "Error in the link between the RMEAS feature" & vbCrLf &
                                        vbCrLf &
                                        "Do you want to continue?")
                    ' Soap open title. The English texts start with Select rather than naming the
                    ' action.
                    rwS.AddResource("AudiplanPropertiesSoapXML_OpenFileDialogTitle", "Select the Soap formatted XMLDataAccess file to load AUDIPLAN/PMP settings")
                    rwS.AddResource("AudiplanPropertiesSoapXML_SaveFileDialogTitle", "Select the XMLDataAccess file to save the current AUDIPLAN/PMP settings Soap formatted")
                    ' Filter text for the Soap dialog, the same as the plain filter below.
                    rwS.AddResource("AudiplanPropertiesSoapXML_SaveFileDialogFilter", "Audiplan/PMP settings")

                    ' Plain open title, parallel to the Soap one.
                    rwS.AddResource("AudiplanPropertiesXML_OpenFileDialogTitle", "Select the XMLDataAccess file to load AUDIPLAN/PMP settings")
                    rwS.AddResource("AudiplanPropertiesXML_SaveFileDialogTitle", "Select the XMLDataAccess file to save the current AUDIPLAN/PMP settings")
                    ' Plain filter text, with the same value as the Soap filter above.
                    rwS.AddResource("AudiplanPropertiesXML_SaveFileDialogFilter", "Audiplan/PMP settings")

                    'insHauptdialog
                    rwS.AddResource("Button_XMLDeserialize_Text", "XMLDataAccess Deserialize from file ...")
                    ' English button texts use Deserialize and Serialize throughout.
                    rwS.AddResource("Button_XMLSerialize_Text", "XMLDataAccess Serialize to file ...")
                    rwS.AddResource("Button_SoapXMLDeserialize_Text", "Soap Deserialize from file ...")
                    ' Soap serialize button.
                    rwS.AddResource("Button_SoapXMLSerialize_Text", "Soap Serialize to file ...")

                    'Category for Properties
                    rwS.AddResource("Category_PCDMIS", "Audiplan/PMP Settings PC-DMIS")
                    ' Display name of the visibility property.
                    rwS.AddResource("Displayname_PC-DMISSichbarJaNein", "PC-DMIS visible")
                    ' Three lines: a summary, then a True line and a False line, each option
                    ' indented with two spaces and a dash.
                    rwS.AddResource("Description_PC-DMISSichbarJaNein", "This defined wether or not the PC-DMIS is visible during the import" & vbCrLf &
                                                                        "  -  True    the import is slow (but visible) " & vbCrLf &
                                                                        "  -  False    ihe import is fast (and invisible)")

                    ' Value label with a colon.
                    rwS.AddResource("PropertiesStatusTest_Wert", "Value:")
                    ' Previous-value label with a colon.
                    rwS.AddResource("PropertiesStatusTest_Vorher", "Previous:")

                    ' Load group header.
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_Header", "XMLDataAccess Deserialization")
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_Message", "Load settings from a XMLDataAccess file")
                    ' Success status in brackets, [ OK ].
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_StatusOK", "Load Items from XMLDataAccess File [ OK ]")
                    ' Failure status in brackets, [ FAILED ].
                    rwS.AddResource("PropertiesSetComment_DeserializationFromXML_StatusFAILED", "Load Items from XMLDataAccess File [ FAILED ]")

                    ' Save group header.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_Header", "XMLDataAccess Serialization")
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_Message", "Save the current settings to a XMLDataAccess file")
                    ' Save success status.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_StatusOK", "Save Items to XMLDataAccess File [ OK ]")
                    ' Save failure status, in the same form as the load failure.
                    rwS.AddResource("PropertiesSetComment_SerializationToXML_StatusFAILED", "Save Items to XMLDataAccess File [ FAILED ]")

                    ' The English header is longer than the German Einstellungen. Both are one
                    ' line.
                    rwS.AddResource("PropertiesSetComment_AudiplanPMPIntro_Header", "PC-DMIS Import Settings")
                    ' One-line description of what the settings apply to.
                    rwS.AddResource("PropertiesSetComment_AudiplanPMPIntro_Message", "Settings for the import of an INS file to PC-DMIS")

                    ' English texts for the suffix-less CheckAll family. The .Text family in the
                    ' helpers has the same English wording.
                    rwS.AddResource("CheckAll_ToolStripMenuItem", "Check all")
                    rwS.AddResource("UncheckAll_ToolStripMenuItem", "Uncheck all")
                    rwS.AddResource("CheckSelected_ToolStripMenuItem", "Check selected")
                    rwS.AddResource("UncheckSelected_ToolStripMenuItem", "Uncheck selected")
                    ' Alignment-only check text.
                    rwS.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem", "Check only the alignment")
                    ' Complement of the line above.
                    rwS.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem", "Check all execpt the alignment")

                    ' Body of the question box, ending in a question mark.
                    rwS.AddResource("MessageBox_DoYouWantToCreateLocalAlignmentNamedWKS.Text", "Do you want to insert the local internal WKS alignment?")
                    ' Caption of the same box, also a question.
                    rwS.AddResource("MessageBox_DoYouWantToCreateLocalAlignmentNamedWKS.Caption", "Insert local WKS alignment?")

                    ' Ends without punctuation, like the German, so the name that follows
                    ' completes the sentence.
                    rwS.AddResource("PCDComment_PleaseMoveTheProbeToTheCenterOf", "Please move the probe to the center of")
                    ' LBL.Text in English, the same word as the other two of keys.
                    rwS.AddResource("LBL.Text", "of")

                    ' The English helper calls repeat the German order one for one, so the same
                    ' keys are written in the same sequence into the English file.
                    Call LocalizeTheUpdateColorsDialog(rwS, "gb")
                    ' Writes Cancel under btn_Cancel.Text again after the colors helper.
                    Call LocalizeTheUpdateThePPDialog(rwS, "gb")
                    ' Adds btn_OK.Text with a capital K, the same split as in German.
                    Call LocalizeTheSearchForDialog(rwS, "gb")
                    ' Adds the second English btn_Ok.Text, again Ok.
                    Call LocalizeTheComparePPAndINSFeatureDialog(rwS, "gb")
                    ' Writes Update under btn_UpdatePP.Text a second time and Cancel under
                    ' btn_Cancel.Text once more.
                    Call LocalizeTheCollectTheVWContourPointsDialog(rwS, "gb")
                    ' Adds the four contour display texts.
                    Call LocalizeTheShowTheVWContourPointsDialog(rwS, "gb")
                    ' Adds the English property texts, including both Description_MerkmalID
                    ' writes.
                    Call LocalizeTheAudiPlanProperties(rwS, "gb")
                    ' Adds the duplicate-features texts and btn_Back.Text.
                    Call LocalizeTheDuplicateDeletedFeaturesDialog(rwS, "gb")
                    ' Last helper before Close. It adds the English Comment_ texts.
                    Call Localize_PartProgramStrings_CSVConverter(rwS, "gb")
                    ' Close completes the English file. It must follow the last helper call, just
                    ' as in the German block.
                    rwS.Close()
                ' Any other language value writes nothing and leaves both files as they are. A
                ' third language would need a case here, a read path, and its own case in both
                ' readers, which currently send every value but "de" to English.
                Case Else
            End Select

        End Sub

        ''' <summary>
        ''' Adds the property texts (CategoryAttribute_, Category_, Displayname_ and Description_
        ''' keys) to the open writer w. Only "de" and "gb" add anything, and w must not have been
        ''' closed yet. A Nothing writer throws NullReferenceException at the first AddResource for
        ''' a known language.
        ''' </summary>
        Public Sub LocalizeTheAudiPlanProperties(w As System.Resources.ResXResourceWriter, sLang As String)

            'Category for Properties
            Select Case sLang
                ' Each setting has a Displayname_ and a Description_ key with the same suffix.
                ' Both keys must be spelled the same in the "gb" block.
                Case "de"
                    ' CategoryAttribute_ElementtypErkennung is the only key with the
                    ' CategoryAttribute_ prefix. Every other group uses Category_.
                    w.AddResource("CategoryAttribute_ElementtypErkennung", "Elementtyperkennung")
                    ' Display name for the detection method, paired with the three-line
                    ' description next.
                    w.AddResource("Displayname_ElementtypErkennung", "Art der Elementtyperkennung")
                    ' Three lines: a heading sentence, then one indented line for each of the two
                    ' options, each introduced by two spaces and a dash.
                    w.AddResource("Description_ElementtypErkennung", "Die Art der Elementtyperkennung." & vbCrLf &
                                         "  -  VW    Der Elementtyp und das Messprinzip werden über den Elementnamen abgeleitet" & vbCrLf &
                                         "  -  AUDI  Der Elementtyp wird anhand der Elemenkennung in dem Zeilen T1 -T3 abgeleitet")

                    ' The six type keys from Kreis to Beschnitt each pair
                    ' Displayname_ElementtypErkennung_ plus the type with a Description_ that
                    ' names lines T1-T3 and the type.
                    w.AddResource("Displayname_ElementtypErkennung_Kreis", "Kennung Kreis")
                    w.AddResource("Description_ElementtypErkennung_Kreis", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Kreis festgelegt")
                    ' Langloch pair. Its description differs from the Kreis one only in the type
                    ' word.
                    w.AddResource("Displayname_ElementtypErkennung_Langloch", "Kennung Langloch")
                    w.AddResource("Description_ElementtypErkennung_Langloch", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Langloch festgelegt")
                    ' Rechteckloch pair, in the same sentence form.
                    w.AddResource("Displayname_ElementtypErkennung_Rechteckloch", "Kennung Reckteckloch")
                    w.AddResource("Description_ElementtypErkennung_Rechteckloch", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Reckteckloch festgelegt")
                    ' NEck pair. The display name says Vieleck.
                    w.AddResource("Displayname_ElementtypErkennung_NEck", "Kennung Vieleck")
                    w.AddResource("Description_ElementtypErkennung_NEck", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Vieleck festgelegt")
                    ' Kugel pair.
                    w.AddResource("Displayname_ElementtypErkennung_Kugel", "Kennung Kugel")
                    w.AddResource("Description_ElementtypErkennung_Kugel", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Kugel festgelegt")
                    ' Beschnitt pair. Its description names Beschnittpunkt.
                    w.AddResource("Displayname_ElementtypErkennung_Beschnitt", "Kennung Beschnittpunkt")
                    w.AddResource("Description_ElementtypErkennung_Beschnitt", "Anhand dieses Kennung in den Zeilen T1-T3 wird das Element als Beschnittpunkt festgelegt")

                    ' The Like in this display name refers to the Visual Basic Like operator,
                    ' whose examples are in Description_Elementerkennung_LIKE below.
                    w.AddResource("Displayname_ElementtypErkennung_ElementName", "Elementname like")
                    ' Two lines: what the pattern describes, then which elements the update takes
                    ' into account.
                    w.AddResource("Description_ElementtypErkennung_ElementName", "Diese Kennung beschreibt mit Hilfe des Like Operators einen gültigen Elementnamen." & vbCrLf &
                                  "Elemente die der Like Kennung entsprechen werden bei der Programmaktualisierung berücksichtigt.")

                    'Category for Properties
                    w.AddResource("Category_RMeas", "Relativmessung")
                    ' Category_RMeas is followed by its switch. The RMeasJaNein display name and
                    ' description are one line each.
                    w.AddResource("Displayname_RMeasJaNein", "Relativmessungen aktivieren")
                    ' One long line with no vbCrLf. It notes that the INS file has to mark the
                    ' related points.
                    w.AddResource("Description_RMeasJaNein", "Hiermit wird die Relativmessung zweier Punkte zueinander aktiviert. In der INS-Datei müssen die zueinandergehörenden Punkte gekennzeichnet sein.")
                    ' Display name for the R point detection string.
                    w.AddResource("Displayname_ElementtypErkennung_RPunkt", "R-Punkte")
                    ' This text ends with "Beispiele:", and Description_Elementerkennung_LIKE
                    ' starts with two line breaks. Joining the two puts the examples after an
                    ' empty line. The G, V, Corner, BA, F and RPS descriptions end the same way.
                    w.AddResource("Description_ElementtypErkennung_RPunkt", "Diese Kennung in Zeile T3 kennzeichnet die einen Messpunkt des Typs R-Punkt der INS-Datei." & vbCrLf &
                                                                             vbCrLf &
                                                                             "Gesucht wird mittels des 'Like' Operators. Beispiele:")
                    ' The display name RMEAS-Punkte sits under the key FPunkt. Only the key is
                    ' matched, never the label.
                    w.AddResource("Displayname_ElementtypErkennung_FPunkt", "RMEAS-Punkte")
                    ' Three lines ending in Beispiele:, the same form as the RPunkt description.
                    w.AddResource("Description_ElementtypErkennung_FPunkt", "Diese Kennung in Zeile T3 kennzeichnet die Elemente der INS Datei die auf ein RMEAS-Element verweisen." & vbCrLf &
                                                                             vbCrLf &
                                                                             "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' The R, F and G descriptions name line T3. The V, Corner and BA descriptions
                    ' name T2, and the RPS description below names T1.
                    w.AddResource("Displayname_ElementtypErkennung_GPunkt", "G-Punkte")
                    ' G point description in the same three-line form.
                    w.AddResource("Description_ElementtypErkennung_GPunkt", "Diese Kennung in Zeile T3 kennzeichnet die zueinandergehörenden Messpunkte des Typs G-Punkte der INS-Datei." & vbCrLf &
                                                                             vbCrLf &
                                                                        "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' Vorantastpunkte label. The description names line T2.
                    w.AddResource("Displayname_ElementtypErkennung_VPunkt", "Vorantastpunkte")
                    w.AddResource("Description_ElementtypErkennung_VPunkt", "Diese Kennung in Zeile T2 kennzeichnet die zueinandergehörenden Messpunkte des Typs Vorantastpunkt der INS-Datei." & vbCrLf &
                                                                             vbCrLf &
                                                                      "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' Cornerpunkt pair, also naming line T2.
                    w.AddResource("Displayname_ElementtypErkennung_CornerPunkt", "Cornerpunkt")
                    w.AddResource("Description_ElementtypErkennung_CornerPunkt", "Diese Kennung in Zeile T2 kennzeichnet die zueinandergehörenden Messpunkte des Typs Cornerpunkt der INS-Datei." & vbCrLf &
                                                                             vbCrLf &
                                                                      "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' The key contains a hyphen in BA-Punkt. Both blocks use the same hyphenated
                    ' name.
                    w.AddResource("Displayname_ElementtypErkennung_BA-Punkt", "BA Punkt")
                    w.AddResource("Description_ElementtypErkennung_BA-Punkt", "Diese Kennung in Zeile T2 kennzeichnet die zueinandergehörenden Messpunkte des Typs BA-Punkt der INS-Datei." & vbCrLf &
                                                                                             vbCrLf &
                                                                                      "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' This text is identical in both languages. Each doubled quote inside the
                    ' literal yields one quote in the stored text, so ""F"" Like ""f"" is stored
                    ' as "F" Like "f". It begins with two line breaks.
                    w.AddResource("Description_Elementerkennung_LIKE", vbCrLf & vbCrLf &
                                  "Dim testCheck As Boolean" & vbCrLf &
                                    "' The following statement returns True (does ""F"" satisfy ""F""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""F""" & vbCrLf &
                                    "' The following statement returns False for Option Compare Binary" & vbCrLf &
                                    "'    and True for Option Compare Text (does ""F"" satisfy ""f""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""f""" & vbCrLf &
                                    "' The following statement returns False (does ""F"" satisfy ""FFF""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""FFF""" & vbCrLf &
                                    "' The following statement returns True (does ""aBBBa"" have an ""a"" at the" & vbCrLf &
                                    "'    beginning, an ""a"" at the end, and any number of characters in " & vbCrLf &
                                    "'    between?)" & vbCrLf &
                                    "testCheck = ""aBBBa"" Like ""a*a""" & vbCrLf &
                                    "' The following statement returns True (does ""F"" occur in the set of" & vbCrLf &
                                    "'    characters from ""A"" through ""Z""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""[A-Z]""" & vbCrLf &
                                    "' The following statement returns False (does ""F"" NOT occur in the " & vbCrLf &
                                    "'    set of characters from ""A"" through ""Z""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""[!A-Z]""" & vbCrLf &
                                    "' The following statement returns True (does ""a2a"" begin and end with" & vbCrLf &
                                    "'    an ""a"" and have any single-digit number in between?)" & vbCrLf &
                                    "testCheck = ""a2a"" Like ""a#a""" & vbCrLf &
                                    "' The following statement returns True (does ""aM5b"" begin with an ""a""," & vbCrLf &
                                    "'    followed by any character from the set ""L"" through ""P"", followed" & vbCrLf &
                                    "'    by any single-digit number, and end with any character NOT in" & vbCrLf &
                                    "'    the character set ""c"" through ""e""?)" & vbCrLf &
                                    "testCheck = ""aM5b"" Like ""a[L-P]#[!c-e]""" & vbCrLf &
                                    "' The following statement returns True (does ""BAT123khg"" begin with a" & vbCrLf &
                                    "'    ""B"", followed by any single character, followed by a ""T"", and end" & vbCrLf &
                                    "'    with zero or more characters of any type?)" & vbCrLf &
                                    "testCheck = ""BAT123khg"" Like ""B?T*""" & vbCrLf &
                                    "' The following statement returns False (does ""CAT123khg""?) begin with" & vbCrLf &
                                    "'    a ""B"", followed by any single character, followed by a ""T"", and" & vbCrLf &
                                    "'    end with zero or more characters of any type?)" & vbCrLf &
                                    "testCheck = ""CAT123khg"" Like ""B?T*""" & vbCrLf)

                    ' Category_AutoKreissuche heads the hole-search group: the switch, then
                    ' Durchmesser and Suchabstand.
                    w.AddResource("Category_AutoKreissuche", "Automatische Kreissuche")
                    ' Switch display name for the hole search.
                    w.AddResource("Displayname_AutoKreissucheJaNein", "Kreis suchen aktivieren")
                    ' One-line description of the switch.
                    w.AddResource("Description_AutoKreissucheJaNein", "Hier kann die automatische Kreissuche aktiviert werden")
                    ' Here the Description_ is written before its Displayname_, and the English
                    ' block writes them the other way round. Lookups ignore the order.
                    w.AddResource("Description_Durchmesser", "Durchmesser ab dem die Kreissuche aktiviert wird")
                    w.AddResource("Displayname_Durchmesser", "Durchmesser")

                    ' The Suchabstand description also comes before its display name.
                    w.AddResource("Description_Suchabstand", "Eingabe des Suchabstandes für die Kreissuche")
                    w.AddResource("Displayname_Suchabstand", "Suchabstand")

                    ' The category and display name carry the same text, 3-2-1 Ausrichtung.
                    w.AddResource("Category_Ausrichtung", "3-2-1 Ausrichtung")
                    w.AddResource("Displayname_AusrichtungJaNein", "3-2-1 Ausrichtung")
                    ' The description key is Description_Ausrichtung, without the JaNein of its
                    ' display key. Each must be requested with its own name.
                    w.AddResource("Description_Ausrichtung", "Mit 'True' wird eine 3-2-1 Audiplan/PMP konforme Ausrichtung erstellt")

                    ' RPS detection display name.
                    w.AddResource("Displayname_RPSKennung", "RPS Kennung")
                    ' The RPS description names line T1 and ends in Beispiele:, like the other
                    ' Like-based descriptions.
                    w.AddResource("Description_RPSKennung", "Diese Kennung in Zeile T1 kennzeichnet die RPS Elemente der INS-Datei." & vbCrLf &
                                                                              vbCrLf &
                                  "Gesucht wird mittels des 'Like' Operators. Beispiele:")

                    ' The display name is the single word Name. The description says whose name it
                    ' is.
                    w.AddResource("Displayname_NameAusrichtung", "Name")
                    w.AddResource("Description_NameAusrichtung", "Das ist der Name der 3-2-1 Audiplan/PMP Ausrichtung im Messprogramm")

                    ' Wiederholschleifen is the label for the iteration count.
                    w.AddResource("Displayname_AnzahlDerIterationen", "Wiederholschleifen")
                    w.AddResource("Description_AnzahlDerIterationen", "Legt die ´maximale Anzahl der Wiederholschleifen für die 3-2-1 Audiplan/PMP Ausrichtung im Messprogramm fest")

                    ' Tolerance display name.
                    w.AddResource("Displayname_Toleranz", "Toleranz")
                    ' Toleranz and Zielradius are both described as an Abbruchkriterium, a stop
                    ' condition for the same alignment.
                    w.AddResource("Description_Toleranz", "Legt die Toleranz als Abbruchkriterium für die 3-2-1 Audiplan/PMP Ausrichtung im Messprogramm fest")

                    ' Zielradius description, written before its display name.
                    w.AddResource("Description_Zielradius", "Legt den Zielradius als Abbruchkriterium für die 3-2-1 Audiplan/PMP Ausrichtung im Messprogramm fest")
                    w.AddResource("Displayname_Zielradius", "Zielradius")

                    ' The description states the two choices, ein- or mehrfach.
                    w.AddResource("Description_LochungenNurEinmalMessen", "Legt fest, ob die Lochungen in der 3-2-1 Audiplan/PMP Ausrichtung im Messprogramm ein- oder mehrfach gemessen werden")
                    ' Display name for the measure-once switch.
                    w.AddResource("Displayname_LochungenNurEinmalMessen", "Lochungen nur einmal messen")

                    ' Category for mirroring, one word in both languages.
                    w.AddResource("Category_MirrorPMPFeatures", "Spiegeln")
                    ' Display name of the mirror switch.
                    w.AddResource("Displayname_IsMirrorPMPFeaturesEnabled", "Elemente spiegeln")
                    ' Three lines: what the switch decides, then True and False, each on its own
                    ' line with a two-space indent, the layout of
                    ' Description_PC-DMISSichbarJaNein.
                    w.AddResource("Description_IsMirrorPMPFeaturesEnabled", "Legt fest, ob die Elemente werden beim Einlesen der INS Datei gespiegelt werden." & vbCrLf &
                                                                        "  -  True    Ein zusätzliches, gespiegeltes Element wird erstellt." & vbCrLf &
                                                                        "  -  False   Es wird kein gespiegeltes Element erstellt.")

                    ' Category_Sonstige collects the remaining switches below.
                    w.AddResource("Category_Sonstige", "Sonstige")
                    ' BTA display name.
                    w.AddResource("Displayname_BTAAusrichtungJaNein", "BTA Ausrichtung")
                    ' One line with two sentences, no vbCrLf.
                    w.AddResource("Description_BTAAusrichtungJaNein", "Aktiviert oder deaktiviert die BTA Ausrichtung an der Vorrichtung. Wird speziell bei AUDI verwendet.")

                    ' E-Rules display name.
                    w.AddResource("Displayname_ERuleJaNein", "E-Rules verwenden")
                    w.AddResource("Description_ERuleJaNein", "Aktiviert oder deaktiviert die Verwendung der E-Rules aus der INS Datei zur Erstellung der Merkmale.")

                    ' Position tolerance display name.
                    w.AddResource("Displayname_PositionJaNein", "Positionstoleranz verwenden")
                    w.AddResource("Description_PositionJaNein", "Aktiviert oder deaktiviert die Verwendung der Positionstoleranzen aus der INS Datei zur Erstellung der Merkmale.")

                    ' Tip command display name, with ü in the key.
                    w.AddResource("Displayname_TasterEinfügenJaNein", "Erstelle Tasteraufruf")
                    w.AddResource("Description_TasterEinfügenJaNein", "Aktiviert oder deaktiviert das Einfügen eines Tasterbefehls vor jedem Element.")

                    ' Two-arm display name.
                    w.AddResource("Displayname_ZweiarmProgrammJaNein", "Arm2 Elemente einfügen")
                    ' The sign rule in words: a feature whose Y coordinate is positive goes to
                    ' Arm2. Example: Y = 12.5 falls under it, while Y = -12.5 and Y = 0 are not
                    ' positive and are not covered by this text.
                    w.AddResource("Description_ZweiarmProgrammJaNein", "Aktiviert oder deaktiviert das Einfügen von Elementen für den Arm2. Wenn die Y Koordinate des Elements ein positives Vorzeichen hat wird das Element dem Arm2 zugewiesen.")

                    ' The display name puts the digit 10 first.
                    w.AddResource("Displayname_10StelligeNamenJaNein", "10 stellige Namen")
                    ' Worked example of the described cut: with the switch on, a name of 12
                    ' characters keeps its first 10.
                    w.AddResource("Description_10StelligeNamenJaNein", "Aktiviert oder deaktiviert das Abschneiden der Namen nach der 10ten Stellen.")

                    ' Display name of the edge vector setting.
                    w.AddResource("Displayname_KantenPunktVektorIsEdgeVector", "Kantenpunktvektor")
                    ' One-line description. The two option labels follow under _Option1 and
                    ' _Option2.
                    w.AddResource("Description_KantenPunktVektorIsEdgeVector", "Legt fest wie der Kantenpunktvektor verwendet wird.")
                    ' Option1 is the surface label and Option2 is the edge label. The English
                    ' block keeps the same numbering, so the option order must match in both
                    ' languages.
                    w.AddResource("Displayname_Description_KantenPunktVektorIsEdgeVector_Option1", "Oberfläche")
                    ' Option2, Kante, completes the two choices. The English file stores Surface
                    ' and Edge under the same keys.
                    w.AddResource("Displayname_Description_KantenPunktVektorIsEdgeVector_Option2", "Kante")

                    w.AddResource("Category_Merkmal", "Merkmal")
                    ' Display name of the dimension naming setting.
                    w.AddResource("Displayname_MerkmalID", "Merkmalname")
                    ' Description_MerkmalID is written again three lines down with a longer text.
                    ' A lookup yields only one of the two, so a change made here alone may not
                    ' reach the user.
                    w.AddResource("Description_MerkmalID", "Festlegen der Merkmalsbenamung.")
                    ' Option1 label, Standard.
                    w.AddResource("Displayname_MerkmalID_Option1", "Standard")
                    ' Option2 label. The second Description_MerkmalID write spells out this
                    ' combination with an example.
                    w.AddResource("Displayname_MerkmalID_Option2", "Standard + Elementname")
                    ' This is the second, multi-line write of Description_MerkmalID. It mirrors
                    ' the first write above, and the English block does the same.
                    w.AddResource("Description_MerkmalID", "Festlegen der Merkmalsbenamung." & vbCrLf &
                                     "Standard -> PC-DMIS Standard Merkmalname (z.B. Lage1)" & vbCrLf &
                                     "Standard + Elementname -> Standard Merkmalname + PMP Elementname (z.B. Lage_KSLV900LNN)")

                ' The English block must use the same keys as the "de" case above, including the
                ' duplicate Description_MerkmalID.
                Case "gb"
                    'Category For Properties
                    w.AddResource("CategoryAttribute_ElementtypErkennung", "Featuretyp detection")
                    ' CategoryAttribute and Displayname carry the same English text.
                    w.AddResource("Displayname_ElementtypErkennung", "Featuretyp detection")
                    ' Three lines, as in German, with one indented line per option.
                    w.AddResource("Description_ElementtypErkennung", "The method to detect the feature type." & vbCrLf &
                                         "  -  VW    to detect the featuretyp from the last characters of the feature name" & vbCrLf &
                                         "  -  AUDI  to detect the featuretype from a string inside of the comment lines")

                    w.AddResource("Displayname_ElementtypErkennung_Kreis", "Cirle")
                    ' The six English type descriptions repeat one sentence, changing only the
                    ' type name at the end.
                    w.AddResource("Description_ElementtypErkennung_Kreis", "This string in the lines T1-T3 indicates all feature of type Circle")
                    ' Round slot pair.
                    w.AddResource("Displayname_ElementtypErkennung_Langloch", "Round slot")
                    w.AddResource("Description_ElementtypErkennung_Langloch", "This string in the lines T1-T3 indicates all feature of type Round Slot")
                    ' Square slot pair under the key Rechteckloch.
                    w.AddResource("Displayname_ElementtypErkennung_Rechteckloch", "Square slot")
                    w.AddResource("Description_ElementtypErkennung_Rechteckloch", "This string in the lines T1-T3 indicates all feature of type Square Slot")
                    ' Polygon pair under the key NEck.
                    w.AddResource("Displayname_ElementtypErkennung_NEck", "Polygon")
                    w.AddResource("Description_ElementtypErkennung_NEck", "This string in the lines T1-T3 indicates all feature of type Polygon")
                    ' Sphere pair under the key Kugel.
                    w.AddResource("Displayname_ElementtypErkennung_Kugel", "Sphere")
                    w.AddResource("Description_ElementtypErkennung_Kugel", "This string in the lines T1-T3 indicates all feature of type Sphere")
                    ' Edge point display name under the key Beschnitt.
                    w.AddResource("Displayname_ElementtypErkennung_Beschnitt", "Edge point")
                    w.AddResource("Description_ElementtypErkennung_Beschnitt", "This string in the lines T1-T3 indicates all feature of type Egde")
                    ' Display name with like in lower case, as in German.
                    w.AddResource("Displayname_ElementtypErkennung_ElementName", "Featurename like")
                    ' Two lines, matching the German description.
                    w.AddResource("Description_ElementtypErkennung_ElementName", "This pattern describes the Like rule how the feature name is build." & vbCrLf &
                                  "Featurenames that follows the Like pattern will be considerd during the Update Operation.")

                    'Category for Properties
                    w.AddResource("Category_RMeas", "Relative Measurement")
                    ' Relative measurement switch display name.
                    w.AddResource("Displayname_RMeasJaNein", "Enable relative measurments")
                    ' One line with no vbCrLf, like the German text.
                    w.AddResource("Description_RMeasJaNein", "This enables the relative measurements of two linked features if this is requested in the INS file")

                    ' R point display name.
                    w.AddResource("Displayname_ElementtypErkennung_RPunkt", "R-Points")
                    ' Same three-line form as the German RPunkt text, ending in Examples: so the
                    ' Like examples can follow.
                    w.AddResource("Description_ElementtypErkennung_RPunkt", "This string in the line T3 indicates a feature as R-Points." & vbCrLf &
                                                                             vbCrLf &
                                                                             "The search uses the 'Like' operator. Examples:")
                    ' RMEAS display name under the key FPunkt.
                    w.AddResource("Displayname_ElementtypErkennung_FPunkt", "RMEAS-Points")
                    ' Three lines ending in Examples:.
                    w.AddResource("Description_ElementtypErkennung_FPunkt", "This string in the line T3 indicates all feature that have a RMEAS-Points." & vbCrLf &
                                                                             vbCrLf &
                                                                            "The search uses the 'Like' operator. Examples:")

                    ' G point display name.
                    w.AddResource("Displayname_ElementtypErkennung_GPunkt", "G-Points")
                    ' Three lines, the last naming the Like operator.
                    w.AddResource("Description_ElementtypErkennung_GPunkt", "This string in the line T3 indicates all feature that are linked together as G-Points." & vbCrLf &
                                                                             vbCrLf &
                                                                      "The search use the 'Like' operator. Examples:")

                    ' The prehit label is stored under the key VPunkt.
                    w.AddResource("Displayname_ElementtypErkennung_VPunkt", "Prehit points")
                    ' Three lines. The first line names line T2.
                    w.AddResource("Description_ElementtypErkennung_VPunkt", "This string in the line T2 indicates all feature as only prehit points for RMEAS measurements." & vbCrLf &
                                                                             vbCrLf &
                                                                      "The search use the 'Like' operator. Examples:")

                    ' Cornerpoint pair.
                    w.AddResource("Displayname_ElementtypErkennung_CornerPunkt", "Cornerpoint")
                    w.AddResource("Description_ElementtypErkennung_CornerPunkt", "This string in the line T2 indicates all feature of type Cornerpoint." & vbCrLf &
                                                                             vbCrLf &
                                                                      "The search use the 'Like' operator. Examples:")

                    ' BA point pair with the hyphenated key BA-Punkt.
                    w.AddResource("Displayname_ElementtypErkennung_BA-Punkt", "BA point")
                    ' Names line T2, as the German text does.
                    w.AddResource("Description_ElementtypErkennung_BA-Punkt", "This string in the line T2 indicates all feature of type BA point." & vbCrLf &
                                                                             vbCrLf &
                                                                      "The search use the 'Like' operator. Examples:")

                    ' This text is the same as the German Description_Elementerkennung_LIKE,
                    ' character for character. If one is changed, change the other to match.
                    w.AddResource("Description_Elementerkennung_LIKE", vbCrLf & vbCrLf &
                                  "Dim testCheck As Boolean" & vbCrLf &
                                    "' The following statement returns True (does ""F"" satisfy ""F""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""F""" & vbCrLf &
                                    "' The following statement returns False for Option Compare Binary" & vbCrLf &
                                    "'    and True for Option Compare Text (does ""F"" satisfy ""f""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""f""" & vbCrLf &
                                    "' The following statement returns False (does ""F"" satisfy ""FFF""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""FFF""" & vbCrLf &
                                    "' The following statement returns True (does ""aBBBa"" have an ""a"" at the" & vbCrLf &
                                    "'    beginning, an ""a"" at the end, and any number of characters in " & vbCrLf &
                                    "'    between?)" & vbCrLf &
                                    "testCheck = ""aBBBa"" Like ""a*a""" & vbCrLf &
                                    "' The following statement returns True (does ""F"" occur in the set of" & vbCrLf &
                                    "'    characters from ""A"" through ""Z""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""[A-Z]""" & vbCrLf &
                                    "' The following statement returns False (does ""F"" NOT occur in the " & vbCrLf &
                                    "'    set of characters from ""A"" through ""Z""?)" & vbCrLf &
                                    "testCheck = ""F"" Like ""[!A-Z]""" & vbCrLf &
                                    "' The following statement returns True (does ""a2a"" begin and end with" & vbCrLf &
                                    "'    an ""a"" and have any single-digit number in between?)" & vbCrLf &
                                    "testCheck = ""a2a"" Like ""a#a""" & vbCrLf &
                                    "' The following statement returns True (does ""aM5b"" begin with an ""a""," & vbCrLf &
                                    "'    followed by any character from the set ""L"" through ""P"", followed" & vbCrLf &
                                    "'    by any single-digit number, and end with any character NOT in" & vbCrLf &
                                    "'    the character set ""c"" through ""e""?)" & vbCrLf &
                                    "testCheck = ""aM5b"" Like ""a[L-P]#[!c-e]""" & vbCrLf &
                                    "' The following statement returns True (does ""BAT123khg"" begin with a" & vbCrLf &
                                    "'    ""B"", followed by any single character, followed by a ""T"", and end" & vbCrLf &
                                    "'    with zero or more characters of any type?)" & vbCrLf &
                                    "testCheck = ""BAT123khg"" Like ""B?T*""" & vbCrLf &
                                    "' The following statement returns False (does ""CAT123khg""?) begin with" & vbCrLf &
                                    "'    a ""B"", followed by any single character, followed by a ""T"", and" & vbCrLf &
                                    "'    end with zero or more characters of any type?)" & vbCrLf &
                                    "testCheck = ""CAT123khg"" Like ""B?T*""" & vbCrLf)

                    ' Category name for the hole-search group.
                    w.AddResource("Category_AutoKreissuche", "Activate Search Hole")
                    ' Switch display name.
                    w.AddResource("Displayname_AutoKreissucheJaNein", "Search for holes")
                    ' Switch description.
                    w.AddResource("Description_AutoKreissucheJaNein", "Here you can enable the automatic search for holes")
                    ' Here the display name comes before the description.
                    w.AddResource("Displayname_Durchmesser", "Diameter")
                    ' One-line description of the diameter threshold.
                    w.AddResource("Description_Durchmesser", "If the diameter is less than this value an automatic search is inserted")

                    ' Search distance display name.
                    w.AddResource("Displayname_Suchabstand", "Search distance")
                    ' Search distance description.
                    w.AddResource("Description_Suchabstand", "Insert the search distance for the search hole")

                    ' The category and display name share the text 3-2-1 Alignment.
                    w.AddResource("Category_Ausrichtung", "3-2-1 Alignment")
                    w.AddResource("Displayname_AusrichtungJaNein", "3-2-1 Alignment")
                    ' Description stored under Description_Ausrichtung, as in German.
                    w.AddResource("Description_Ausrichtung", "Select 'True' if you want to create an 3-2-1 Audiplan/PMP conform alignment")
                    ' RPS display name.
                    w.AddResource("Displayname_RPSKennung", "RPS feature detection")
                    ' Names line T1 and ends in Examples:.
                    w.AddResource("Description_RPSKennung", "This string in the line T1 indicates all 3-2-1 alignment features in the INS file." & vbCrLf &
                                                                              vbCrLf &
                                  "The search uses the 'Like' operator. Examples:")

                    ' The name display name is the same word in both languages.
                    w.AddResource("Displayname_NameAusrichtung", "Name")
                    ' Names the alignment whose name is set.
                    w.AddResource("Description_NameAusrichtung", "This is the name of the 3-2-1 Audiplan/PMP alignment in your part program")

                    ' Iteration count display name.
                    w.AddResource("Displayname_AnzahlDerIterationen", "Number of iterations")
                    ' Describes the value as a maximal number of loops.
                    w.AddResource("Description_AnzahlDerIterationen", "Defines the maximal number of iteration loops for the 3-2-1 Audiplan/PMP alignment in your part program")

                    ' Tolerance display name.
                    w.AddResource("Displayname_Toleranz", "Tolerance")
                    w.AddResource("Description_Toleranz", "Define the toleranz als exit critism for the 3-2-1 Audiplan/PMP alignment in your part program")

                    ' Target radius description, written before its display name.
                    w.AddResource("Description_Zielradius", "Define the target radius als exit critism for the 3-2-1 Audiplan/PMP alignment in your part program")
                    ' Target radius display name.
                    w.AddResource("Displayname_Zielradius", "Target radius")

                    ' Once-or-multiple measurement description.
                    w.AddResource("Description_LochungenNurEinmalMessen", "Defines if holes in a 3-2-1 Audiplan/PMP alignment in the part program gets measure once or multiple times")
                    ' Measure-once display name.
                    w.AddResource("Displayname_LochungenNurEinmalMessen", "Measure holes only once")

                    ' Mirror category.
                    w.AddResource("Category_MirrorPMPFeatures", "Mirror")
                    ' Mirror switch display name.
                    w.AddResource("Displayname_IsMirrorPMPFeaturesEnabled", "Mirror features")
                    ' Three lines: heading, True line and False line, as in German.
                    w.AddResource("Description_IsMirrorPMPFeaturesEnabled", "Defined wether the features from the INS file gets mirrored during the import." & vbCrLf &
                                                                        "  -  True    An additional, mirrored feature gets created." & vbCrLf &
                                                                        "  -  False   No mirrored feature gets created.")

                    ' Category for the remaining switches.
                    w.AddResource("Category_Sonstige", "Misc")
                    ' BTA display name.
                    w.AddResource("Displayname_BTAAusrichtungJaNein", "BTA alignement")
                    ' One line with two sentences.
                    w.AddResource("Description_BTAAusrichtungJaNein", "This enables/disables the so called BTA alignment which is an alignment on the fixture. This specially used at AUDI")

                    ' E-rules display name.
                    w.AddResource("Displayname_ERuleJaNein", "Use E-rules")
                    ' E-rules description.
                    w.AddResource("Description_ERuleJaNein", "This enables/disables the E-rules from the INS file to create the dimensions")

                    ' Position tolerance display name.
                    w.AddResource("Displayname_PositionJaNein", "Use position tolerances")
                    ' Position tolerance description.
                    w.AddResource("Description_PositionJaNein", "This enables/disables the use of position tolerances")

                    ' Tip command display name.
                    w.AddResource("Displayname_TasterEinfügenJaNein", "Create Tip commands")
                    ' Tip command description.
                    w.AddResource("Description_TasterEinfügenJaNein", "This enables/disables the creation of tip commands before each feature")

                    ' Arm2 display name.
                    w.AddResource("Displayname_ZweiarmProgrammJaNein", "Create arm2 features")
                    ' States the same Y sign rule as the German description.
                    w.AddResource("Description_ZweiarmProgrammJaNein", "Enables/disables the creation of features for arm2. If the Y coordinate of the feature has a positive sign the feature gets assigned to the arm2.")

                    ' Display name naming the 10th character.
                    w.AddResource("Displayname_10StelligeNamenJaNein", "Cut ID after 10th char")
                    ' Describes the cut after the 10th character.
                    w.AddResource("Description_10StelligeNamenJaNein", "Enables/disables the cut of the ID after the 10th character.")

                    ' Edge vector display name.
                    w.AddResource("Displayname_KantenPunktVektorIsEdgeVector", "Edgepointvector")
                    ' Edge vector description.
                    w.AddResource("Description_KantenPunktVektorIsEdgeVector", "Defines how the Edgepointvector will get used.")
                    ' Option1 label, Surface.
                    w.AddResource("Displayname_Description_KantenPunktVektorIsEdgeVector_Option1", "Surface")
                    ' Option2 label, Edge.
                    w.AddResource("Displayname_Description_KantenPunktVektorIsEdgeVector_Option2", "Edge")

                    ' Category for the dimension naming.
                    w.AddResource("Category_Merkmal", "Dimension")
                    ' Dimension naming display name.
                    w.AddResource("Displayname_MerkmalID", "Dimension name")
                    ' Description_MerkmalID is written twice in the English file as well, first
                    ' with this one-line text and then with the longer one below.
                    w.AddResource("Description_MerkmalID", "Definition of the dimension name.")
                    ' Option1 label, Default.
                    w.AddResource("Displayname_MerkmalID_Option1", "Default")
                    ' Option2 label, combining the default with the feature ID.
                    w.AddResource("Displayname_MerkmalID_Option2", "Default + FeatureID")
                    ' This is the second write of Description_MerkmalID for English. Its z.B.
                    ' examples name LOC1 and LOC_KSLV900LNN where the German text names Lage1 and
                    ' Lage_KSLV900LNN.
                    w.AddResource("Description_MerkmalID", "Definition of the dimension name." & vbCrLf &
                                     "Default -> PC-DMIS default dimension name (z.B. LOC1)" & vbCrLf &
                                     "Default + FeatureID -> Default dimension name + PMP FeatureID (z.B. LOC_KSLV900LNN)")

            End Select
        End Sub

        ''' <summary>
        ''' Adds the update-colors dialog texts to the open writer w for "de" or "gb"; any other
        ''' value adds nothing. The btn_Ok.Text and btn_Cancel.Text keys written here are shared
        ''' with other dialogs in the same file.
        ''' </summary>
        Public Sub LocalizeTheUpdateColorsDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Each helper selects the language the same way Make_ResX does: only the exact strings
            ' "de" and "gb" add anything.
            Select Case sLang
                Case "de"
                    ' Title of the colors dialog, with .Text appended to the form name.
                    w.AddResource("UpdateColors.Text", "Aktualisieren Farben festlegen")
                    ' Group box text of the colors dialog.
                    w.AddResource("gbx_UpdateColors.Text", "Farben festlegen")
                    ' Reset button text.
                    w.AddResource("btn_Reset.Text", "Standardfarben zurückholen")
                    ' btn_Ok.Text is also written by LocalizeTheComparePPAndINSFeatureDialog into
                    ' the same file, with the same "Ok" text. The two dialogs therefore share a
                    ' single entry.
                    w.AddResource("btn_Ok.Text", "Ok")
                    ' btn_Cancel.Text is also written by LocalizeTheUpdateThePPDialog,
                    ' LocalizeTheCollectTheVWContourPointsDialog and LocalizeTheSearchForDialog
                    ' into the same file. The four German writes all say "Abbruch" and the four
                    ' English ones all say "Cancel". A dialog that needs its own cancel text needs
                    ' its own key.
                    w.AddResource("btn_Cancel.Text", "Abbruch")
                    ' The four button texts end in three dots. The English ones do too, from
                    ' Update... to Delete...
                    w.AddResource("btn_UpdateFeature.Text", "Aktualisieren...")
                    ' Unchanged button text.
                    w.AddResource("btn_NothingToDo.Text", "Unverändert...")
                    ' Add button text.
                    w.AddResource("btn_AddPMPFeature.Text", "Hinzufügen...")
                    ' Delete button text.
                    w.AddResource("btn_DeletePPFeature.Text", "Löschen...")

                Case "gb"
                    ' English colors dialog title.
                    w.AddResource("UpdateColors.Text", "Select Update Colors")
                    ' Group box text.
                    w.AddResource("gbx_UpdateColors.Text", "Select Colors")
                    ' Reset button text.
                    w.AddResource("btn_Reset.Text", "Recall standard colors")
                    ' English btn_Ok.Text, the same Ok as in German.
                    w.AddResource("btn_Ok.Text", "Ok")
                    ' English btn_Cancel.Text, the first of its writes into the English file.
                    w.AddResource("btn_Cancel.Text", "Cancel")
                    ' Update button text.
                    w.AddResource("btn_UpdateFeature.Text", "Update...")
                    ' Unchanged button text.
                    w.AddResource("btn_NothingToDo.Text", "Unchanged...")
                    ' Add button text.
                    w.AddResource("btn_AddPMPFeature.Text", "Add...")
                    ' Delete button text.
                    w.AddResource("btn_DeletePPFeature.Text", "Delete...")

            End Select
        End Sub

        ''' <summary>
        ''' Adds the texts of the part-program update dialog. btn_Cancel.Text and btn_UpdatePP.Text
        ''' written here are also written by other helpers into the same file.
        ''' </summary>
        Public Sub LocalizeTheUpdateThePPDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' The helper adds nothing for a code other than "de" or "gb".
            Select Case sLang
                Case "de"
                    ' The stored title ends with a space after Werkstückprogramm, and Read_ResX
                    ' returns it with that space.
                    w.AddResource("UpdateThePP.Text", "Aktualisieren des Werkstückprogramm ")
                    ' btn_UpdatePP.Text is written again by
                    ' LocalizeTheCollectTheVWContourPointsDialog with the same text,
                    ' "Aktualisieren" or "Update", so both dialogs read the same entry.
                    w.AddResource("btn_UpdatePP.Text", "Aktualisieren")
                    ' Abbruch under btn_Cancel.Text, the same text as in the colors helper.
                    w.AddResource("btn_Cancel.Text", "Abbruch")

                    ' Show-all menu text.
                    w.AddResource("ShowAllFeatures_ToolStripMenuItem.Text", "Zeige alle Elemente")
                    ' Show-only-updated menu text.
                    w.AddResource("ShowUpdateFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die Elemente die aktualisiert werden")
                    ' The .Text suffix keeps these keys separate from the
                    ' CheckAll_ToolStripMenuItem family written in Make_ResX, which have no suffix
                    ' and carry different German wording.
                    w.AddResource("CheckAll_ToolStripMenuItem.Text", "Alle markieren")
                    ' Uncheck-all text for the .Text family.
                    w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Alle demarkieren")
                    ' Check-selected text.
                    w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Auswahl markieren")
                    ' Uncheck-selected text.
                    w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Auswahl demarkieren")
                    ' Delete, modify and add each get three menu texts: check all of that kind,
                    ' check only that kind, and check all except that kind.
                    w.AddResource("CheckTheDeleteFeatures_ToolStripMenuItem.Text", "Alle 'Löschen' Elemente markieren")
                    ' Check-only-delete text.
                    w.AddResource("CheckOnlyTheDeleteFeatures_ToolStripMenuItem.Text", "Nur alle 'Löschen' Elemente markieren")
                    ' Check-all-except-delete text.
                    w.AddResource("CheckAllExecptTheDeleteFeatuers_ToolStripMenuItem.Text", "Alle mit Ausnahme der 'Löschen' Elemente markieren")

                    ' Check-all-modified text.
                    w.AddResource("CheckTheModifiedFeatures_ToolStripMenuItem.Text", "Alle 'Aktualisieren' Elemente markieren")
                    ' Check-only-modified text.
                    w.AddResource("CheckOnlyTheModifiedFeatures_ToolStripMenuItem.Text", "Nur alle 'Aktualisieren' Elemente markieren")
                    ' Check-all-except-modified text.
                    w.AddResource("CheckAllExceptTheModifiedFeatures_ToolStripMenuItem.Text", "Alle mit Ausnahme der 'Aktualisieren' Elemente markieren")

                    ' Check-all-added text.
                    w.AddResource("CheckTheAddedFeatures_ToolStripMenuItem.Text", "Alle 'Hinzufügen' Elemente markieren")
                    ' Check-only-added text.
                    w.AddResource("CheckOnlyTheAddedFeatures_ToolStripMenuItem.Text", "Nur alle 'Hinzufügen' Elemente markieren")
                    ' Check-all-except-added text.
                    w.AddResource("CheckAllExceptTheAddedFeatures_ToolStripMenuItem.Text", "Alle mit Ausnahme der 'Hinzufügen' Elemente markieren")

                Case "gb"
                    ' English update dialog title.
                    w.AddResource("UpdateThePP.Text", "Update the part program")
                    ' Update under btn_UpdatePP.Text, written again by the contour helper.
                    w.AddResource("btn_UpdatePP.Text", "Update")
                    ' Cancel under btn_Cancel.Text.
                    w.AddResource("btn_Cancel.Text", "Cancel")

                    ' Show-all text.
                    w.AddResource("ShowAllFeatures_ToolStripMenuItem.Text", "Show all features")
                    ' Show-only-update text.
                    w.AddResource("ShowUpdateFeaturesOnly_ToolStripMenuItem.Text", "Show only the Update features")
                    ' English check-all text.
                    w.AddResource("CheckAll_ToolStripMenuItem.Text", "Check all")
                    ' English uncheck-all text.
                    w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Uncheck all")
                    ' English check-selected text.
                    w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Check selected")
                    ' English uncheck-selected text.
                    w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Uncheck selected")
                    ' English check-all-delete text.
                    w.AddResource("CheckTheDeleteFeatures_ToolStripMenuItem.Text", "Check all 'Delete' features")
                    ' English check-only-delete text.
                    w.AddResource("CheckOnlyTheDeleteFeatures_ToolStripMenuItem.Text", "Check only all 'Delete' features")
                    ' English check-all-except-delete text.
                    w.AddResource("CheckAllExecptTheDeleteFeatuers_ToolStripMenuItem.Text", "Check all except the 'Delete' features")

                    w.AddResource("CheckTheModifiedFeatures_ToolStripMenuItem.Text", "Check all 'Udate' features")
                    w.AddResource("CheckOnlyTheModifiedFeatures_ToolStripMenuItem.Text", "Check only all 'Udate' features")
                    w.AddResource("CheckAllExceptTheModifiedFeatures_ToolStripMenuItem.Text", "Check all except the 'Udate' features")

                    ' English check-all-added text.
                    w.AddResource("CheckTheAddedFeatures_ToolStripMenuItem.Text", "Check all 'Add' features")
                    ' English check-only-added text.
                    w.AddResource("CheckOnlyTheAddedFeatures_ToolStripMenuItem.Text", "Check only all 'Add' features")
                    ' English check-all-except-added text.
                    w.AddResource("CheckAllExceptTheAddedFeatures_ToolStripMenuItem.Text", "Check all except the 'Add' features")

            End Select

        End Sub

        ''' <summary>
        ''' Adds the contour-point dialog texts. btn_UpdatePP.Text and btn_Cancel.Text are shared
        ''' with the update dialog, and the two texts must agree for both dialogs to read correctly.
        ''' </summary>
        Public Sub LocalizeTheCollectTheVWContourPointsDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Same language selection as the other helpers.
            Select Case sLang
                Case "de"
                    ' The stored title ends with a space.
                    w.AddResource("CollectTheVWContourPoints.Text", "Erstellen der VW Konturpunkte ")
                    ' This is the same key and the same text as in LocalizeTheUpdateThePPDialog,
                    ' so both dialogs show whichever entry Read_ResX returns.
                    w.AddResource("btn_UpdatePP.Text", "Aktualisieren")
                    ' btn_Cancel.Text is written again here. Its text matches the other three
                    ' writes of this key in the same file.
                    w.AddResource("btn_Cancel.Text", "Abbruch")
                    ' Auto search button text.
                    w.AddResource("btn_AutoFind.Text", "Auto Suchen")
                    ' Create button text.
                    w.AddResource("btn_Create.Text", "Erstelle")

                    ' The bare key Feature has no suffix. German stores Element with a capital,
                    ' English stores feature in lower case.
                    w.AddResource("Feature", "Element")
                    ' One Show...FeaturesOnly key per point type, BA, BB, BD, BF and BG in this
                    ' block.
                    w.AddResource("ShowBAFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die BA Punkte")
                    ' BB filter text.
                    w.AddResource("ShowBBFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die BB Punkte")
                    ' BD filter text.
                    w.AddResource("ShowBDFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die BD Punkte")
                    ' BF filter text.
                    w.AddResource("ShowBFFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die BF Punkte")
                    ' BG filter text.
                    w.AddResource("ShowBGFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die BG Punkte")

                    ' Show-all-labels text.
                    w.AddResource("TSMIShowAll.Text", "Zeige Etiketten aller Elemente")
                    ' Hide-all-labels text.
                    w.AddResource("TSMIHideAll.Text", "Verstecke Etiketten aller Elemente")
                    ' Show-selected-labels text.
                    w.AddResource("TSMIShowSelectedOnly.Text", "Zeige nur die Etiketten der augewählten Elemente")
                    ' Hide-selected-labels text.
                    w.AddResource("TSMIHideSelectedOnly.Text", "Verstecke nur die Etiketten der augewählten Elemente")
                    ' Two preliminary probing marks, PPP1 and PPP2, and four desired-point marks,
                    ' DP1 to DP4, each under its own key.
                    w.AddResource("TSMIMarkThisRowAs_PPP1.Text", "Markiere ausgewähltes Element als Vorantastpunkt 1")
                    ' Second preliminary probing mark.
                    w.AddResource("TSMIMarkThisRowAs_PPP2.Text", "Markiere ausgewähltes Element als Vorantastpunkt 2")
                    ' First desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP1.Text", "Markiere ausgewähltes Element als Sollpunkt 1")
                    ' Second desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP2.Text", "Markiere ausgewähltes Element als Sollpunkt 2")
                    ' Third desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP3.Text", "Markiere ausgewähltes Element als Sollpunkt 3")
                    ' Fourth desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP4.Text", "Markiere ausgewähltes Element als Sollpunkt 4")
                    ' Unmark text for the selected row.
                    w.AddResource("TSMIUnMarkThisRow.Text", "Demarkiere ausgewähltes Element")

                    ' Create items for six point types: BA, BB, BD, BF, BG and BK.
                    w.AddResource("TSMICreate_BA.Text", "Erstelle BA Element")
                    ' BB create text.
                    w.AddResource("TSMICreate_BB.Text", "Erstelle BB Element")
                    ' BD create text.
                    w.AddResource("TSMICreate_BD.Text", "Erstelle BD Element")
                    ' BF create text.
                    w.AddResource("TSMICreate_BF.Text", "Erstelle BF Element")
                    ' BG create text.
                    w.AddResource("TSMICreate_BG.Text", "Erstelle BG Element")
                    ' BK create text.
                    w.AddResource("TSMICreate_BK.Text", "Erstelle BK Element")

                    ' The Exception_ keys hold message texts under names that describe the failed
                    ' check.
                    w.AddResource("Exception_CommandIsNothing", "Der aktuelle Befehl in WS-Programm ist leer")
                    ' Not-a-feature message.
                    w.AddResource("Exception_CommandIsNotAFeature", "Der aktuelle Befehl in WS-Programm ist kein Element")

                    ' Distance check message, naming the preliminary point and desired point 2.
                    w.AddResource("Exception_DistanceBetweenPPP1AndDP2", "Der Abstand zwischen dem Vorantastpunkt und dem Sollpunkt2 ist größer als zulässig.")
                    ' Plane check message for desired point 1.
                    w.AddResource("Exception_PD1NotInSectionCutPlane", "Der Sollpunkt 1 liegt nicht in vorgebeneben Schnittebene")

                Case "gb"
                    ' English contour dialog title.
                    w.AddResource("CollectTheVWContourPoints.Text", "Create the VW contour points")
                    ' Update under btn_UpdatePP.Text, the same text as in the update helper.
                    w.AddResource("btn_UpdatePP.Text", "Update")
                    ' Cancel under btn_Cancel.Text once more.
                    w.AddResource("btn_Cancel.Text", "Cancel")
                    ' Auto search button text.
                    w.AddResource("btn_AutoFind.Text", "Auto search")
                    ' Create button text.
                    w.AddResource("btn_Create.Text", "Create")

                    ' Lower-case feature under the bare key Feature.
                    w.AddResource("Feature", "feature")
                    ' English BA filter text.
                    w.AddResource("ShowBAFeaturesOnly_ToolStripMenuItem.Text", "Show only the BA points")
                    ' English BB filter text.
                    w.AddResource("ShowBBFeaturesOnly_ToolStripMenuItem.Text", "Show only the BB points")
                    ' English BD filter text.
                    w.AddResource("ShowBDFeaturesOnly_ToolStripMenuItem.Text", "Show only the BD points")
                    ' English BF filter text.
                    w.AddResource("ShowBFFeaturesOnly_ToolStripMenuItem.Text", "Show only the BF points")
                    ' English BG filter text.
                    w.AddResource("ShowBGFeaturesOnly_ToolStripMenuItem.Text", "Show only the BG points")
                    ' English BK filter text.
                    w.AddResource("ShowBKFeaturesOnly_ToolStripMenuItem.Text", "Show only the BK points")

                    ' Show-all-labels text.
                    w.AddResource("TSMIShowAll.Text", "Show labels for all features")
                    ' Hide-all-labels text.
                    w.AddResource("TSMIHideAll.Text", "Hide labels for all features")
                    ' Show-selected-labels text.
                    w.AddResource("TSMIShowSelectedOnly.Text", "Show only the labels of the selected features")
                    ' Hide-selected-labels text.
                    w.AddResource("TSMIHideSelectedOnly.Text", "Hide only the labels of the selected features")
                    ' PPP is spelled out as preliminary probing point in the English texts.
                    w.AddResource("TSMIMarkThisRowAs_PPP1.Text", "Mark selected feature as preliminary probing point 1")
                    ' Second preliminary probing mark.
                    w.AddResource("TSMIMarkThisRowAs_PPP2.Text", "Mark selected feature as preliminary probing point 2")
                    ' DP is spelled out as desired point.
                    w.AddResource("TSMIMarkThisRowAs_DP1.Text", "Mark selected feature as desired point 1")
                    ' Second desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP2.Text", "Mark selected feature as desired point 2")
                    ' Third desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP3.Text", "Mark selected feature as desired point 3")
                    ' Fourth desired-point mark.
                    w.AddResource("TSMIMarkThisRowAs_DP4.Text", "Mark selected feature as desired point 4")
                    ' Unmark text.
                    w.AddResource("TSMIUnMarkThisRow.Text", "Unmark selected feature")

                    ' English create text for BA.
                    w.AddResource("TSMICreate_BA.Text", "Create BA feature")
                    ' BB create text.
                    w.AddResource("TSMICreate_BB.Text", "Create BB feature")
                    ' BD create text.
                    w.AddResource("TSMICreate_BD.Text", "Create BD feature")
                    ' BF create text.
                    w.AddResource("TSMICreate_BF.Text", "Create BF feature")
                    ' BG create text.
                    w.AddResource("TSMICreate_BG.Text", "Create BG feature")
                    ' BK create text.
                    w.AddResource("TSMICreate_BK.Text", "Create BK feature")

                    ' English message for an empty command.
                    w.AddResource("Exception_CommandIsNothing", "Current part program command is nothing")
                    ' English message for a command that is not a feature.
                    w.AddResource("Exception_CommandIsNotAFeature", "Current part program command is not a feature")

                    ' English distance message.
                    w.AddResource("Exception_DistanceBetweenPPP1AndDP2", "The distance between the preliminary probing point and the desired point 2 is larger than permitted.")
                    ' English plane message.
                    w.AddResource("Exception_PD1NotInSectionCutPlane", "The desired point 1 does not lay in the defined section cut plane")

            End Select
        End Sub

        ''' <summary>
        ''' Adds four texts for the contour-point display dialog, for "de" or "gb" only.
        ''' </summary>
        Public Sub LocalizeTheShowTheVWContourPointsDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Same language selection as the other helpers.
            Select Case sLang
                Case "de"
                    ' The stored title ends with a space.
                    w.AddResource("ShowTheVWContourPoints.Text", "Zeige VW Konturpunkte ")
                    ' Delete item for the contour feature.
                    w.AddResource("TSMIDeleteThisVWFeature.Text", "Lösche Element")
                    ' Conversion into a group with relative measurement.
                    w.AddResource("TSMIConvertThisVWFeatureToBXRmeasGroup.Text", "In Elementgruppe mit RMESS Messung umwandeln")
                    ' Conversion into single points.
                    w.AddResource("TSMIConvertThisVWFeatureToSinglePoints.Text", "In Einzelpunkte umwandeln")

                Case "gb"
                    ' English display dialog title.
                    w.AddResource("ShowTheVWContourPoints.Text", "Show the VW contour points")
                    ' English delete item.
                    w.AddResource("TSMIDeleteThisVWFeature.Text", "Delete Feature")
                    ' English group conversion item.
                    w.AddResource("TSMIConvertThisVWFeatureToBXRmeasGroup.Text", "Convert to group of features with RMEAS measurement")
                    ' English single point conversion item.
                    w.AddResource("TSMIConvertThisVWFeatureToSinglePoints.Text", "Convert to single points")

            End Select
        End Sub

        ''' <summary>
        ''' Adds the search dialog texts. btn_OK.Text here differs in letter case from the
        ''' btn_Ok.Text used by the other dialogs.
        ''' </summary>
        Public Sub LocalizeTheSearchForDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Same language selection as the other helpers.
            Select Case sLang
                Case "de"
                    ' Search dialog title.
                    w.AddResource("DialogElementSuchen.Text", "Element suchen")
                    ' Search label text.
                    w.AddResource("lblSearchFor.Text", "Suchen nach")
                    ' btn_OK.Text differs from btn_Ok.Text only in letter case. Under Option
                    ' Compare Binary, Read_ResX treats them as two separate keys, so each must be
                    ' looked up with its exact spelling.
                    w.AddResource("btn_OK.Text", "Ok")
                    ' btn_Cancel.Text is written here for the fourth time in this file, with the
                    ' same text as the other three writes.
                    w.AddResource("btn_Cancel.Text", "Abbruch")

                Case "gb"
                    ' English search dialog title.
                    w.AddResource("DialogElementSuchen.Text", "Search feature")
                    ' English search label.
                    w.AddResource("lblSearchFor.Text", "Search for")
                    ' English btn_OK.Text with a capital K.
                    w.AddResource("btn_OK.Text", "Ok")
                    ' English btn_Cancel.Text, Cancel.
                    w.AddResource("btn_Cancel.Text", "Cancel")

            End Select
        End Sub

        ''' <summary>
        ''' Adds the compare dialog texts for "de" or "gb".
        ''' </summary>
        Public Sub LocalizeTheComparePPAndINSFeatureDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Unlike the other helpers, this one returns quietly when the writer is Nothing
            ' instead of failing on the first AddResource.
            If w Is Nothing Then Exit Sub

            ' Reached only with a writer that is not Nothing.
            Select Case sLang
                Case "de"
                    ' The stored title ends with a space.
                    w.AddResource("ComparePPAndINSFeature.Text", "Vergleich der Elemente aus Werkstückprogramm und INS-Datei ")
                    ' Group box for the program element.
                    w.AddResource("gbx_PartProgramCommand.Text", "Element im Werkstückprogramm")
                    ' Group box for the INS file element.
                    w.AddResource("gbx_INSFileCommand.Text", "Element in der INS-Datei")
                    ' Coordinate label.
                    w.AddResource("lbl_Coord.Text", "Koordinate")
                    ' Surface label.
                    w.AddResource("lbl_Surface.Text", "Oberfläche")
                    ' Edge vector text.
                    w.AddResource("Edgevector.Text", "Kante")
                    ' Slot vector text.
                    w.AddResource("Slotvector.Text", "Richtung")
                    ' btn_Ok.Text is also written by LocalizeTheUpdateColorsDialog. Both writes
                    ' say "Ok", so the shared entry fits both dialogs.
                    w.AddResource("btn_Ok.Text", "Ok")
                    ' The sentence ends with vom Typ, so a type name appended after it completes
                    ' the sentence.
                    w.AddResource("Exception_NotEnoughPMPFeatureToCreateThisFeature", "Nicht genügend PMP Element vorhanden zum Erstellen eines VW-Messprinzip Elements vom Typ")

                Case "gb"
                    ' English compare dialog title.
                    w.AddResource("ComparePPAndINSFeature.Text", "Comparision of the feature frm the part program and the INS file")
                    ' English group box for the program element.
                    w.AddResource("gbx_PartProgramCommand.Text", "Element in the part program")
                    ' English group box for the INS element.
                    w.AddResource("gbx_INSFileCommand.Text", "Element in the INS file")
                    ' Coordinate label.
                    w.AddResource("lbl_Coord.Text", "Coordinate")
                    ' Surface label.
                    w.AddResource("lbl_Surface.Text", "Surface")
                    ' Edge text.
                    w.AddResource("Edgevector.Text", "Edge")
                    ' Slot text.
                    w.AddResource("Slotvector.Text", "Slot")
                    ' English btn_Ok.Text, Ok.
                    w.AddResource("btn_Ok.Text", "Ok")
                    ' Ends with of Type, so an appended type name completes the sentence, as in
                    ' German.
                    w.AddResource("Exception_NotEnoughPMPFeatureToCreateThisFeature", "Not enough PMP features to create a VW-Messprinzip feature of Type")

            End Select
        End Sub

        ''' <summary>
        ''' Adds the texts of the duplicate-features dialog. The grid column keys follow the pattern
        ''' DGV.&lt;column&gt;.HeaderText.
        ''' </summary>
        Public Sub LocalizeTheDuplicateDeletedFeaturesDialog(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Same language selection as the other helpers.
            Select Case sLang
                Case "de"
                    ' Title of the duplicate-features dialog.
                    w.AddResource("DuplicateDeletedFeature.Text", "Mehrfach eingelesene Elemente")
                    ' The column name inside the key, such as Qualitätskriterium, is part of the
                    ' key and is matched exactly. It must stay the same in both blocks.
                    w.AddResource("DGV.Qualitätskriterium.HeaderText", "Qualitätskriterium")
                    ' INS file column header.
                    w.AddResource("DGV.InsDatei.HeaderText", "INS-Datei")
                    ' Creation column header.
                    w.AddResource("DGV.Creation.HeaderText", "Erstellt")
                    ' Update column header.
                    w.AddResource("DGV.Update.HeaderText", "Aktualisiert")
                    ' Back button text, used only by this helper.
                    w.AddResource("btn_Back.Text", "Zurück")

                    ' Mirrored-only filter text.
                    w.AddResource("ShowMirroredFeaturesOnly_ToolStripMenuItem.Text", "Zeige nur die gespiegelten Elemente")
                    ' Original-only filter text.
                    w.AddResource("ShowOnlyTheOriginalFeatures_ToolStripMenuItem.Text", "Zeige nur die ungespiegelten Elemente")

                Case "gb"
                    ' English dialog title.
                    w.AddResource("DuplicateDeletedFeature.Text", "Features imported multiple times")
                    ' The column key keeps the German name Qualitätskriterium, and only the header
                    ' text is English.
                    w.AddResource("DGV.Qualitätskriterium.HeaderText", "Quality Criteria")
                    ' English INS file header.
                    w.AddResource("DGV.InsDatei.HeaderText", "INS File")
                    ' English creation header.
                    w.AddResource("DGV.Creation.HeaderText", "Creation")
                    ' English update header.
                    w.AddResource("DGV.Update.HeaderText", "Update")
                    ' English back button.
                    w.AddResource("btn_Back.Text", "Back")

                    ' English mirrored filter.
                    w.AddResource("ShowMirroredFeaturesOnly_ToolStripMenuItem.Text", "Show only the mirrored features")
                    ' English original filter.
                    w.AddResource("ShowOnlyTheOriginalFeatures_ToolStripMenuItem.Text", "Show only the un mirrored features")

            End Select
        End Sub

        ''' <summary>
        ''' Adds three texts for the CSV converter, for "de" or "gb" only; any other value adds
        ''' nothing.
        ''' </summary>
        Public Sub Localize_PartProgramStrings_CSVConverter(w As System.Resources.ResXResourceWriter, sLang As String)
            ' Same language selection as the other helpers.
            Select Case sLang
                Case "de"
                    ' Adjust request text.
                    w.AddResource("Comment_BitteEinstellen", "Bitte einstellen")
                    ' The text starts with the unit "mm", so it reads after a number. The English
                    ' text "mm deviation" keeps the same order.
                    w.AddResource("Comment_EinstellpunktDeviation", "mm Abweichung")
                    ' The text contains a hyphen between the error and the result, and is stored
                    ' as one line.
                    w.AddResource("Comment_FehlerInRPSAusrichtung", "FEHLER in RPS Ausrichtung - Ausrichtung wurde abgebrochen")

                Case "gb"
                    ' English adjust text.
                    w.AddResource("Comment_BitteEinstellen", "Please adjust")
                    ' Starts with the unit mm, as the German text does.
                    w.AddResource("Comment_EinstellpunktDeviation", "mm deviation")
                    ' English error text, with the same hyphen layout as the German text.
                    w.AddResource("Comment_FehlerInRPSAusrichtung", "ERROR in RPS alignment - alignment was cancelled")

            End Select

        End Sub

    End Class
End Namespace
