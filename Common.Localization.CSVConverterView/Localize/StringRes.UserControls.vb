' Builds localized display texts for several user controls and a grid view, writing them into
' resource files as name/value string pairs. Every method takes an open ResXResourceWriter and a
' language code, picks one branch with Select Case for "de", "gb" or "cz", and calls AddResource
' once per entry of that branch. Any other code, including Nothing, matches no Case and adds
' nothing, since no method has a Case Else. Within one method the three branches add the same set
' of resource names, and only the values differ, so the files written for different languages
' carry matching keys. The methods hold no state and return nothing, so the caller decides which
' writer receives which language and must call them while that writer still accepts resources.
Option Strict On
Option Explicit On
Option Infer Off
Imports System
Imports System.IO
Imports System.Resources
Imports System.Resources.ResXResourceWriter
Imports System.Windows

Namespace Localize
    Partial Public Class StringRes

        'Group: CSVConverterView.Views
        ''' <summary>
        ''' Localizes the UserControl_ErrorWarningMessageTab User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub Localize_UserControl_ErrorWarningMessageTab(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            'Specific localization
            'Specific language part

            Select Case sLanguage
                ' Each Case label is compared with the whole sLanguage string, so "de" selects
                ' this branch while a code such as "de-DE" matches none of the three labels and
                ' the method returns with the writer unchanged.
                Case "de"
                    'Global: UserControl_ErrorWarningMessageTab.xaml
                    w.AddResource("TabItem_NullVon.Header", "0 von")
                    ' TabItem_Error.Header and TabItem_Fehlern.Header are separate keys; here they
                    ' get different words, while the gb and cz branches give both keys the same
                    ' text, so each key has to be edited on its own.
                    w.AddResource("TabItem_Error.Header", "Fehler")
                    ' The key name is used exactly as spelled in all three branches, and that
                    ' shared spelling is what makes the entries line up across the language files.
                    w.AddResource("TabItem_Fehlern.Header", "Fehlern")
                    w.AddResource("TabItem_Warning.Header", "Warnungen")
                    w.AddResource("TabItem_Message.Header", "Meldungen")

                ' English branch; it adds the same five names as the de branch, and each branch
                ' holds its own literals, so a change here alters only the file written with "gb".
                Case "gb"
                    'Global: UserControl_ErrorWarningMessageTab.xaml
                    w.AddResource("TabItem_NullVon.Header", "0 of")
                    ' With sLanguage = "gb" the writer receives "Errors" under this key and again
                    ' under TabItem_Fehlern.Header on the next call.
                    w.AddResource("TabItem_Error.Header", "Errors")
                    w.AddResource("TabItem_Fehlern.Header", "Errors")
                    w.AddResource("TabItem_Warning.Header", "Warnings")
                    w.AddResource("TabItem_Message.Header", "Messages")

                ' For sLanguage = "cz" the five entries are TabItem_NullVon.Header = "0 z"
                ' followed by the four tab headers Chyby, Chyby, Varování and Zprávy.
                Case "cz"
                    ' The value begins with a literal 0 and contains no format placeholder, so the
                    ' digit is stored in the resource as plain text in every language.
                    w.AddResource("TabItem_NullVon.Header", "0 z")
                    w.AddResource("TabItem_Error.Header", "Chyby")
                    w.AddResource("TabItem_Fehlern.Header", "Chyby")
                    w.AddResource("TabItem_Warning.Header", "Varování")
                    w.AddResource("TabItem_Message.Header", "Zprávy")

            End Select
        End Sub

        ''' <summary>
        ''' Localizes the UserControl_FeaturesThatCouldNotBeWritten User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub Localize_UserControl_FeaturesThatCouldNotBeWritten(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            'Localize the UserControl_FeaturesThatCouldNotBeWritten component

            'Specific localization
            'Specific language part
            Select Case sLanguage
                ' w is passed ByRef, but the method only calls AddResource on it and never assigns
                ' it, so the caller's writer variable still refers to the same writer afterwards.
                Case "de"
                    'Global: UserControl_FeaturesThatCouldNotBeWritten.xaml
                    w.AddResource("GridViewColumn_Image.Header", "Typ")
                    ' Three column headers per language, written under identical names in each
                    ' branch so a lookup key is the same whichever file is loaded.
                    w.AddResource("GridViewColumn_Feature.Header", "Element")
                    w.AddResource("GridViewColumn_Reason.Header", "Ursache")

                ' English values for the three column headers; the key strings are unchanged from
                ' the de branch.
                Case "gb"
                    'Global: UserControl_FeaturesThatCouldNotBeWritten.xaml
                    w.AddResource("GridViewColumn_Image.Header", "Type")
                    w.AddResource("GridViewColumn_Feature.Header", "Feature")
                    w.AddResource("GridViewColumn_Reason.Header", "Reason")

                ' The de and cz branches both use the literal "Typ" for
                ' GridViewColumn_Image.Header, but each branch holds its own copy, so changing one
                ' language never alters another.
                Case "cz"
                    w.AddResource("GridViewColumn_Image.Header", "Typ")
                    w.AddResource("GridViewColumn_Feature.Header", "Prvek")
                    ' Last entry of this method; an unmatched language code skips all three
                    ' branches and leaves the writer without any of these column headers.
                    w.AddResource("GridViewColumn_Reason.Header", "Důvod")

            End Select
        End Sub

        ''' <summary>
        ''' Localizes the UserControl_ErrorWarningMessage User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub Localize_UserControl_ErrorWarningMessage(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            'Localize the UserControl_ErrorWarningMessage component

            Select Case sLanguage
                ' Every branch adds six entries, one context menu header and five data grid column
                ' headers; since ResXResourceWriter refuses further resources once it has been
                ' generated or closed, this method has to run before the caller finishes the
                ' writer.
                Case "de"
                    'Global: UserControl_ErrorWarningMessage.xaml
                    w.AddResource("MenuItem_SelectInFeaturesAndOperations.Header", "Element im Datagrid anzeigen")
                    ' Column header keys follow the pattern element name, a dot, then the property
                    ' name Header, and the same pattern is kept in all three branches.
                    w.AddResource("DataGridTemplateColumn_Feature.Header", "Element")
                    w.AddResource("DataGridTemplateColumn_Line.Header", "Zeile")
                    ' The key DataGridTemplateColumn_RPSElementKommentar.Header must be written
                    ' exactly as here in every branch for the three files to share it; only the
                    ' value changes per language.
                    w.AddResource("DataGridTemplateColumn_RPSElementKommentar.Header", "Kommentar")
                    w.AddResource("DataGridTemplateColumn_Description.Header", "Beschreibung")
                    w.AddResource("DataGridTemplateColumn_Filename.Header", "Dateiname")

                ' English branch with the same six names as the de branch; for example
                ' DataGridTemplateColumn_Line.Header receives "Line" here and "Zeile" in German.
                Case "gb"
                    'Global: UserControl_ErrorWarningMessage.xaml
                    w.AddResource("MenuItem_SelectInFeaturesAndOperations.Header", "Show Feature in Datagrid")
                    w.AddResource("DataGridTemplateColumn_Feature.Header", "Feature")
                    w.AddResource("DataGridTemplateColumn_Line.Header", "Line")
                    w.AddResource("DataGridTemplateColumn_RPSElementKommentar.Header", "Comment")
                    w.AddResource("DataGridTemplateColumn_Description.Header", "Description")
                    w.AddResource("DataGridTemplateColumn_Filename.Header", "Filename")

                ' Czech branch adding the same six names; the menu header value is the longest
                ' text in this method in every language.
                Case "cz"
                    'Global: UserControl_ErrorWarningMessage.xaml
                    w.AddResource("MenuItem_SelectInFeaturesAndOperations.Header", "Zobrazit prvek v tabulce údajů")
                    w.AddResource("DataGridTemplateColumn_Feature.Header", "Prvek")
                    w.AddResource("DataGridTemplateColumn_Line.Header", "Řádek")
                    w.AddResource("DataGridTemplateColumn_RPSElementKommentar.Header", "Komentář")
                    w.AddResource("DataGridTemplateColumn_Description.Header", "Popis")
                    ' The file name column header closes the cz branch; no entry is added after
                    ' End Select, so nothing is shared between languages.
                    w.AddResource("DataGridTemplateColumn_Filename.Header", "Název souboru")

            End Select
        End Sub

        ''' <summary>
        ''' Localizes the UserControl_CSVFeaturesTreeByLayer User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub Localize_UserControl_CSVFeaturesTreeByLayer(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            ' Each branch adds 28 entries: four context menu headers followed by 24 layer texts,
            ' and the three branches use the same 28 names.
            Select Case sLanguage
                Case "de"
                    ' The four menu entries pair up as mark and unmark for a file and for a layer;
                    ' each pair needs both keys present in every language.
                    w.AddResource("MenuItem_MarkSelectedFile.Header", "Datei markieren")
                    w.AddResource("MenuItem_UnmarkSelectedFile.Header", "Markierung für Datei aufheben")
                    w.AddResource("MenuItem_MarkSelectedLayer.Header", "Layer markieren")
                    w.AddResource("MenuItem_UnmarkSelectedLayer.Header", "Markierung für Layer aufheben")

                    ' Unlike the menu keys, the DataTemplate_Layer_ keys have no property part
                    ' after a dot; the suffixes run 0, 1, 16, 17, 32, 33, 36, 37, 48, 49, 52, 53,
                    ' 56, 57, 60, 61, 64, 65, 68, 69, 72, 73, 76 and 77, and within each pair the
                    ' even suffix holds the non-symmetric text and the next odd suffix the
                    ' symmetric one.
                    w.AddResource("DataTemplate_Layer_0", "Analysepunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_1", "Analysepunkt symmetrisch")
                    ' Suffixes that are not listed, such as 2 or 15, get no entry from this method
                    ' in any language.
                    w.AddResource("DataTemplate_Layer_16", "Bemusterungspunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_17", "Bemusterungspunkt symmetrisch")
                    w.AddResource("DataTemplate_Layer_32", "Messpunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_33", "Messpunkt symmetrisch")
                    w.AddResource("DataTemplate_Layer_36", "Messpunkt Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_37", "Messpunkt Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_48", "Funktionsmass nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_49", "Funktionsmass symmetrisch")
                    w.AddResource("DataTemplate_Layer_52", "Funktionsmass Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_53", "Funktionsmass Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_56", "Funktionsmass PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_57", "Funktionsmass PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_60", "Funktionsmass Inline PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_61", "Funktionsmass Inline PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_64", "Q Berichtsmass nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_65", "Q Berichtsmass symmetrisch")
                    w.AddResource("DataTemplate_Layer_68", "Q Berichtsmass Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_69", "Q Berichtsmass Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_72", "Q Berichtsmass PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_73", "Q Berichtsmass PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_76", "Q Berichtsmass Inline PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_77", "Q Berichtsmass Inline PBMS symmetrisch")

                ' English branch; only the four menu headers carry English wording.
                Case "gb"
                    w.AddResource("MenuItem_MarkSelectedFile.Header", "Mark selected File")
                    w.AddResource("MenuItem_UnmarkSelectedFile.Header", "Unmark selected File")
                    w.AddResource("MenuItem_MarkSelectedLayer.Header", "Mark selected Layer")
                    w.AddResource("MenuItem_UnmarkSelectedLayer.Header", "Unmark selected Layer")

                    ' The 24 layer texts in this branch are the same literals as in the de branch;
                    ' since each branch keeps its own copies, editing the German texts does not
                    ' change these.
                    w.AddResource("DataTemplate_Layer_0", "Analysepunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_1", "Analysepunkt symmetrisch")
                    w.AddResource("DataTemplate_Layer_16", "Bemusterungspunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_17", "Bemusterungspunkt symmetrisch")
                    w.AddResource("DataTemplate_Layer_32", "Messpunkt nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_33", "Messpunkt symmetrisch")
                    w.AddResource("DataTemplate_Layer_36", "Messpunkt Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_37", "Messpunkt Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_48", "Funktionsmass nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_49", "Funktionsmass symmetrisch")
                    w.AddResource("DataTemplate_Layer_52", "Funktionsmass Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_53", "Funktionsmass Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_56", "Funktionsmass PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_57", "Funktionsmass PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_60", "Funktionsmass Inline PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_61", "Funktionsmass Inline PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_64", "Q Berichtsmass nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_65", "Q Berichtsmass symmetrisch")
                    w.AddResource("DataTemplate_Layer_68", "Q Berichtsmass Inline nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_69", "Q Berichtsmass Inline symmetrisch")
                    w.AddResource("DataTemplate_Layer_72", "Q Berichtsmass PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_73", "Q Berichtsmass PBMS symmetrisch")
                    w.AddResource("DataTemplate_Layer_76", "Q Berichtsmass Inline PBMS nicht symmetrisch")
                    w.AddResource("DataTemplate_Layer_77", "Q Berichtsmass Inline PBMS symmetrisch")

                ' Czech branch with the same 28 names, all values in Czech.
                Case "cz"
                    w.AddResource("MenuItem_MarkSelectedFile.Header", "Označit vybraný soubor")
                    w.AddResource("MenuItem_UnmarkSelectedFile.Header", "Odznačit vybraný soubor")
                    w.AddResource("MenuItem_MarkSelectedLayer.Header", "Označit vybranou vrstvu")
                    w.AddResource("MenuItem_UnmarkSelectedLayer.Header", "Odznačit vybranou vrstvu")

                    ' Same pairing as the other branches: DataTemplate_Layer_0 takes the
                    ' non-symmetric text and DataTemplate_Layer_1 the symmetric one.
                    w.AddResource("DataTemplate_Layer_0", "Bod analýzy není symetrický")
                    w.AddResource("DataTemplate_Layer_1", "Bod analýzy symetrický")
                    w.AddResource("DataTemplate_Layer_16", "Bod vzorkování není symetrický")
                    w.AddResource("DataTemplate_Layer_17", "Bod vzorkování symetrický")
                    w.AddResource("DataTemplate_Layer_32", "Bod měření není symetrický")
                    w.AddResource("DataTemplate_Layer_33", "Bod měření je symetrický")
                    w.AddResource("DataTemplate_Layer_36", "Bod měření Inline není symetrický")
                    w.AddResource("DataTemplate_Layer_37", "Bod měření Inline symetrický")
                    w.AddResource("DataTemplate_Layer_48", "Funkční rozměr není symetrický")
                    w.AddResource("DataTemplate_Layer_49", "Funkční rozměr symetrický")
                    w.AddResource("DataTemplate_Layer_52", "Funkční rozměr Inline není symetrický")
                    w.AddResource("DataTemplate_Layer_53", "Funkční rozměr Inline symetrický")
                    w.AddResource("DataTemplate_Layer_56", "Funkční rozměr PBMS není symetrický")
                    w.AddResource("DataTemplate_Layer_57", "Funkční rozměr PBMS symetrický")
                    w.AddResource("DataTemplate_Layer_60", "Funkční rozměr Inline PBMS není symetrický")
                    w.AddResource("DataTemplate_Layer_61", "Funkční rozměr Inline PBMS symetrický")
                    w.AddResource("DataTemplate_Layer_64", "Q Rozměr zprávy není symetrický")
                    w.AddResource("DataTemplate_Layer_65", "Q Rozměr zprávy symetrický")
                    w.AddResource("DataTemplate_Layer_68", "Q Rozměr zprávy Inline není symetrický")
                    w.AddResource("DataTemplate_Layer_69", "Q Rozměr zprávy Inline symetrický")
                    w.AddResource("DataTemplate_Layer_72", "Q Rozměr zprávy PBMS není symetrický")
                    w.AddResource("DataTemplate_Layer_73", "Q Rozměr zprávy PBMS symetrický")
                    w.AddResource("DataTemplate_Layer_76", "Q Rozměr zprávy Inline PBMS není symetrický")
                    w.AddResource("DataTemplate_Layer_77", "Q Rozměr zprávy Inline PBMS symetrický")

            End Select
        End Sub

        ''' <summary>
        ''' Localizes the UserControl_CSVFeature User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub Localize_UserControl_CSVFeature(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            ' Three entries per language: two TextBlock labels for the upper and lower tolerance
            ' and one TextBox tooltip.
            Select Case sLanguage
                Case "de"
                    ' The abbreviations are chosen per language, so "U-Tol" is the lower label
                    ' here but the upper label in the gb branch; searching by displayed text
                    ' therefore finds different keys in different languages.
                    w.AddResource("TextBlock_UpperTol.Text", "O-Tol")
                    w.AddResource("TextBlock_LowerTol.Text", "U-Tol")
                    w.AddResource("TextBox_TOL.ToolTip", "Toleranzname")

                ' English branch; with sLanguage = "gb" the upper label is "U-Tol", the lower
                ' "L-Tol".
                Case "gb"
                    w.AddResource("TextBlock_UpperTol.Text", "U-Tol")
                    w.AddResource("TextBlock_LowerTol.Text", "L-Tol")
                    w.AddResource("TextBox_TOL.ToolTip", "Tolerance name")

                ' For sLanguage = "cz" the entries are TextBlock_UpperTol.Text = "H-Tol",
                ' TextBlock_LowerTol.Text = "D-Tol" and the TOL tooltip "Název tolerance".
                Case "cz"
                    w.AddResource("TextBlock_UpperTol.Text", "H-Tol")
                    w.AddResource("TextBlock_LowerTol.Text", "D-Tol")
                    w.AddResource("TextBox_TOL.ToolTip", "Název tolerance")

            End Select
        End Sub

        ''' <summary>
        ''' Localizes the SelectCSVFeaturesDGV_Header Line and its Tooltips User Control
        ''' </summary>
        ''' <param name="w">the ResXResourceWriter reference to the resource file which should be written</param>
        ''' <param name="sLanguage">The language to localize or empty string for the source</param>
        Private Sub LocalizeTheSelectCSVFeaturesDGV_HeaderLinesToolTips(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            'Specific localization
            'Specific language part
            Select Case sLanguage
                ' Each branch adds 26 entries, two HeaderText values and 24 HeaderCell.ToolTipText
                ' values; the keys are plain strings that spell out DGV.Columns(...) with
                ' parentheses, so nothing is indexed or evaluated when they are added.
                Case "de"
                    'Header Line
                    w.AddResource("DGV.Columns(FeatureID).HeaderText", "Element ID")
                    w.AddResource("DGV.Columns(CSVType).HeaderText", "CSV ID")
                    'Tooltips
                    w.AddResource("DGV.Columns(FeatureID).HeaderCell.ToolTipText", "Elementname")
                    ' Tooltip keys keep the column name between the parentheses exactly as
                    ' written, and the same spelling is repeated in the gb and cz branches.
                    w.AddResource("DGV.Columns(CVSTyp).HeaderCell.ToolTipText", "CSV Elementtyp")
                    w.AddResource("DGV.Columns(X).HeaderCell.ToolTipText", "X Koordinate des Mittelpunkts")
                    w.AddResource("DGV.Columns(Y).HeaderCell.ToolTipText", "Y Koordinate des Mittelpunkts")
                    w.AddResource("DGV.Columns(Z).HeaderCell.ToolTipText", "Z Koordinate des Mittelpunkts")
                    w.AddResource("DGV.Columns(I).HeaderCell.ToolTipText", "I Komponente des Normalenvektors")
                    w.AddResource("DGV.Columns(J).HeaderCell.ToolTipText", "J Komponente des Normalenvektors")
                    w.AddResource("DGV.Columns(K).HeaderCell.ToolTipText", "K Komponente des Normalenvektors")
                    w.AddResource("DGV.Columns(Attr1).HeaderCell.ToolTipText", "Attribut für Loch oder Kantenpunkt")
                    ' The & vbNewLine & _ continuations join three constant pieces into one value,
                    ' so this tooltip holds three lines separated by carriage return and line
                    ' feed; Var1 and Var2 receive the same text.
                    w.AddResource("DGV.Columns(Var1).HeaderCell.ToolTipText", "Längen, Durchmesser, Winkel oder Nummern Werte" & vbNewLine & _
                                  "Im Falle von BPT oder PT ist Var2 der Offset der" & vbNewLine & _
                                  "durch die 'Allowance Toleranz gegeben ist.")
                    w.AddResource("DGV.Columns(Var2).HeaderCell.ToolTipText", "Längen, Durchmesser, Winkel oder Nummern Werte" & vbNewLine & _
                                  "Im Falle von BPT oder PT ist Var2 der Offset der" & vbNewLine & _
                                  "durch die 'Allowance Toleranz gegeben ist.")
                    w.AddResource("DGV.Columns(I1).HeaderCell.ToolTipText", "I Komponente des 2ten Vektors")
                    w.AddResource("DGV.Columns(J1).HeaderCell.ToolTipText", "J Komponente des 2ten Vektors")
                    w.AddResource("DGV.Columns(K1).HeaderCell.ToolTipText", "K Komponente des 2ten Vektors")
                    ' Two lines joined by vbNewLine; the break is stored inside the resource
                    ' value, not added by the writer.
                    w.AddResource("DGV.Columns(Orient).HeaderCell.ToolTipText", "Beschreibt ob das Element von Innen oder Aussen gemessen wird." & vbNewLine & _
                                  "Im Falle von BPT oder PT steht hier der AxisLetter der zugehörenden Fläche")
                    w.AddResource("DGV.Columns(TOLName).HeaderCell.ToolTipText", "AxisLetter der Toleranz oder der Toleranzgruppe")
                    ' The "(0..255)" range is only part of the display text; nothing in this
                    ' method checks layer values.
                    w.AddResource("DGV.Columns(Layer).HeaderCell.ToolTipText", "Layernummer aus CATIA (0..255)")
                    w.AddResource("DGV.Columns(Thick).HeaderCell.ToolTipText", "Materialstärke")
                    ' Two-line value; the first line is the same German phrase in the de and gb
                    ' branches.
                    w.AddResource("DGV.Columns(ZGS).HeaderCell.ToolTipText", "Zeichnungs/Geometrie Stand" & vbNewLine & _
                                  "Versionsnummer der Flächen im PDM System")
                    w.AddResource("DGV.Columns(Rad).HeaderCell.ToolTipText", "Zusätzliche Radiusinformation for abgerundete Lochungen")
                    ' TXTName and MSTName get a single "?" as value in every branch, yet both keys
                    ' are still written, so each language file contains them.
                    w.AddResource("DGV.Columns(TXTName).HeaderCell.ToolTipText", "?")
                    w.AddResource("DGV.Columns(MSTName).HeaderCell.ToolTipText", "?")
                    ' Two-line value whose second line describes the 0 case of the flange radius.
                    w.AddResource("DGV.Columns(FlangeRadius).HeaderCell.ToolTipText", "Flankenradius für Kragenlöcher" & vbNewLine & _
                                  "Wenn 0 liegt kein Kragenloch vor")
                    w.AddResource("DGV.Columns(FlangeHeight).HeaderCell.ToolTipText", "Flankenhöhe für Kragenlöcher")

                ' English branch adding the same 26 names in the same order as the de branch.
                Case "gb"
                    'Header Line
                    w.AddResource("DGV.Columns(FeatureID).HeaderText", "Feature ID")
                    w.AddResource("DGV.Columns(CSVType).HeaderText", "CSV ID")
                    'Tooltips
                    w.AddResource("DGV.Columns(FeatureID).HeaderCell.ToolTipText", "Feature name")
                    w.AddResource("DGV.Columns(CVSTyp).HeaderCell.ToolTipText", "Type of the CSV feature")
                    w.AddResource("DGV.Columns(X).HeaderCell.ToolTipText", "X coordinate of the center")
                    w.AddResource("DGV.Columns(Y).HeaderCell.ToolTipText", "Y coordinate of the center")
                    w.AddResource("DGV.Columns(Z).HeaderCell.ToolTipText", "Z coordinate of the center")
                    w.AddResource("DGV.Columns(I).HeaderCell.ToolTipText", "I component of the normal vektor")
                    w.AddResource("DGV.Columns(J).HeaderCell.ToolTipText", "J component of the normal vektor")
                    w.AddResource("DGV.Columns(K).HeaderCell.ToolTipText", "K component of the normal vektor")
                    w.AddResource("DGV.Columns(Attr1).HeaderCell.ToolTipText", "Attribut for a slot or boundary point")
                    ' This call is indented differently from its neighbours, but the continuations
                    ' still join the three pieces into one value identical to the Var2 text that
                    ' follows.
                    w.AddResource("DGV.Columns(Var1).HeaderCell.ToolTipText", "Lenght, diameter, angle or number values" & vbNewLine & _
                  "In the case of BPT oder PT var2 is the offset" & vbNewLine & _
                  "given by the allowance tolerance")
                    w.AddResource("DGV.Columns(Var2).HeaderCell.ToolTipText", "Lenght, diameter, angle or number values" & vbNewLine & _
                                  "In the case of BPT oder PT var2 is the offset" & vbNewLine & _
                                  "given by the allowance tolerance")
                    w.AddResource("DGV.Columns(I1).HeaderCell.ToolTipText", "I componente of the 2nd vector")
                    w.AddResource("DGV.Columns(J1).HeaderCell.ToolTipText", "J componente of the 2nd vector")
                    w.AddResource("DGV.Columns(K1).HeaderCell.ToolTipText", "K componente of the 2nd vector")
                    ' Line continuation lets the second piece sit at any indent; only spaces
                    ' inside the quotes would appear in the tooltip.
                    w.AddResource("DGV.Columns(Orient).HeaderCell.ToolTipText", "Describes if a feature is inspected from INNER or OUTER" & vbNewLine & _
                                            "In the case BPT oder PT the name of the face is stored here")
                    w.AddResource("DGV.Columns(TOLName).HeaderCell.ToolTipText", "AxisLetter of the tolerance oder der tolerance group")
                    ' As in the other branches, the layer range appears only in the display text.
                    w.AddResource("DGV.Columns(Layer).HeaderCell.ToolTipText", "Layer number which is applied in CATIA (0..255)")
                    w.AddResource("DGV.Columns(Thick).HeaderCell.ToolTipText", "Material thickness of the feature location")
                    w.AddResource("DGV.Columns(ZGS).HeaderCell.ToolTipText", "Zeichnungs/Geometrie Stand" & vbNewLine & _
                                  "Version count in PDM system for the surfaces")
                    w.AddResource("DGV.Columns(Rad).HeaderCell.ToolTipText", "Additional radius information for rounded rectangles or squares")
                    w.AddResource("DGV.Columns(TXTName).HeaderCell.ToolTipText", "?")
                    w.AddResource("DGV.Columns(MSTName).HeaderCell.ToolTipText", "?")
                    w.AddResource("DGV.Columns(FlangeRadius).HeaderCell.ToolTipText", "Flange radius for flanged holes" & vbNewLine & _
                                  "If 0, the hole is not flanged")
                    w.AddResource("DGV.Columns(FlangeHeight).HeaderCell.ToolTipText", "Flange height")

                ' Czech branch with the same 26 names as the de and gb branches.
                Case "cz"
                    'Header Line
                    w.AddResource("DGV.Columns(FeatureID).HeaderText", "ID prvku")
                    w.AddResource("DGV.Columns(CSVType).HeaderText", "ID CSV")
                    'Tooltips
                    w.AddResource("DGV.Columns(FeatureID).HeaderCell.ToolTipText", "Název prvku")
                    w.AddResource("DGV.Columns(CVSTyp).HeaderCell.ToolTipText", "Typ prvku CSV")
                    w.AddResource("DGV.Columns(X).HeaderCell.ToolTipText", "X souřadnice středu")
                    w.AddResource("DGV.Columns(Y).HeaderCell.ToolTipText", "Y souřadnice středu")
                    w.AddResource("DGV.Columns(Z).HeaderCell.ToolTipText", "Z souřadnice středu")
                    w.AddResource("DGV.Columns(I).HeaderCell.ToolTipText", "I složka normálového vektoru")
                    w.AddResource("DGV.Columns(J).HeaderCell.ToolTipText", "J složka normálového vektoru")
                    w.AddResource("DGV.Columns(K).HeaderCell.ToolTipText", "K složka normálového vektoru")
                    w.AddResource("DGV.Columns(Attr1).HeaderCell.ToolTipText", "Atribut pro drážku nebo hranový bod")
                    ' As in the other branches, Var1 and Var2 get identical three-line values
                    ' built from constants.
                    w.AddResource("DGV.Columns(Var1).HeaderCell.ToolTipText", "Délky, průměry, úhly nebo číselné hodnoty" & vbNewLine & _
                                  "V případě BPT nebo PT var2 je offset" & vbNewLine & _
                                  "daný povolenou tolerancí")
                    w.AddResource("DGV.Columns(Var2).HeaderCell.ToolTipText", "Délky, průměry, úhly nebo číselné hodnoty" & vbNewLine & _
                                  "V případě BPT nebo PT var2 je offset" & vbNewLine & _
                                  "daný povolenou tolerancí")
                    w.AddResource("DGV.Columns(I1).HeaderCell.ToolTipText", "I složka druhého vektoru")
                    w.AddResource("DGV.Columns(J1).HeaderCell.ToolTipText", "J složka druhého vektoru")
                    w.AddResource("DGV.Columns(K1).HeaderCell.ToolTipText", "K složka druhého vektoru")
                    ' Two-line value; the break comes from vbNewLine between the quoted pieces.
                    w.AddResource("DGV.Columns(Orient).HeaderCell.ToolTipText", "Popisuje, zda je funkce zkontrolována z VNITŘKU nebo VNĚJŠKU" & vbNewLine & _
                                  "V případě BPT oder PT se zde ukládá název výrazu")
                    w.AddResource("DGV.Columns(TOLName).HeaderCell.ToolTipText", "Znak osy tolerance, nebo skupina tolerance")
                    w.AddResource("DGV.Columns(Layer).HeaderCell.ToolTipText", "Číslo vrstvy, které se používá v CATIA (0..255)")
                    w.AddResource("DGV.Columns(Thick).HeaderCell.ToolTipText", "Tloušťka materiálu umístění prvku")
                    w.AddResource("DGV.Columns(ZGS).HeaderCell.ToolTipText", "Stav výkresu/geometrie" & vbNewLine & _
                                  "Počet verzí v PDM systému pro povrchy")
                    w.AddResource("DGV.Columns(Rad).HeaderCell.ToolTipText", "Další informace o poloměru pro zaoblené obdélníky nebo čtverce")
                    w.AddResource("DGV.Columns(TXTName).HeaderCell.ToolTipText", "?")
                    w.AddResource("DGV.Columns(MSTName).HeaderCell.ToolTipText", "?")
                    ' Two-line value; the first line names the radius, the second covers the 0
                    ' case.
                    w.AddResource("DGV.Columns(FlangeRadius).HeaderCell.ToolTipText", "Poloměr zaoblení lemu u lemovaných otvorů" & vbNewLine & _
                                  "Když je 0, otvor není lemovaný")
                    ' Last entry of the cz branch; the Select Case ends without a Case Else, so
                    ' for an unmatched code this method, like every method here, leaves the writer
                    ' untouched.
                    w.AddResource("DGV.Columns(FlangeHeight).HeaderCell.ToolTipText", "Výška lemu")

            End Select
        End Sub

    End Class
End Namespace
