Imports Common.Localization.CSVConverterView
Imports System.Windows

Namespace Global.Common.Localization.DMISConverterView
    ''' <summary>
    ''' Holds the texts of the DMIS converter's main dialog (menu, buttons, tool strip) for one
    ''' culture, read from the keys DialogResources writes. If reading fails, the message box is
    ''' shown and the properties keep whatever was set before the failure.
    ''' </summary>
    Public Class LocalizeMainDialog
        Public Sub New(ByVal _Culture As Globalization.CultureInfo)
            ' FM_Name is used only as the message box caption; the interpolation gives
            ' "DMISConverterView LocalizeMainDialog - Sub New()", which names the class and method
            ' that failed.
            Dim FM_Name As String = $"{NameOf(DMISConverterView)} {NameOf(LocalizeMainDialog)} - {"Sub New()"}"
            Try
                ' Language must be set first because every read below passes it.
                ' TwoLetterISOLanguageName turns de-AT into "de" and fr-FR into "fr".
                ' StringRes.Read_ResX sends every value other than "de" to the English file, so a
                ' French culture gets English texts. If _Culture is Nothing, this line throws, and
                ' every property stays Nothing.
                Language = _Culture.TwoLetterISOLanguageName
                Dim r = Module_Globals.m_ResDMIS
                ' Each key must match, character for character, a key that DialogResources writes.
                ' This one and the next 29 keys come from its DialogMain group, including the
                ' umlauts in names such as MenuItemRückgängig.Text.
                TitleText = r.Read_ResX(Language, "Title")
                ButtonSaveText = r.Read_ResX(Language, "ButtonSave.Text")
                ButtonPrintText = r.Read_ResX(Language, "ButtonPrint.Text")
                LabelMessroutineText = r.Read_ResX(Language, "LabelMessroutine.Text")
                LabelKonvertiertAmText = r.Read_ResX(Language, "LabelKonvertiertAm.Text")
                LabelStatusDerKonvertierungText = r.Read_ResX(Language, "LabelStatusDerKonvertierung.Text")
                MenuItemDateiText = r.Read_ResX(Language, "MenuItemDatei.Text")
                MenuItemEinlesenText = r.Read_ResX(Language, "MenuItemEinlesen.Text")
                MenuItemSpeichernUnterText = r.Read_ResX(Language, "MenuItemSpeichernUnter.Text")
                MenuItemBeendenText = r.Read_ResX(Language, "MenuItemBeenden.Text")
                MenuItemBearbeitenText = r.Read_ResX(Language, "MenuItemBearbeiten.Text")
                MenuItemRückgängigText = r.Read_ResX(Language, "MenuItemRückgängig.Text")
                MenuItemWiederholenText = r.Read_ResX(Language, "MenuItemWiederholen.Text")
                MenuItemAusschneidenText = r.Read_ResX(Language, "MenuItemAusschneiden.Text")
                MenuItemKopierenText = r.Read_ResX(Language, "MenuItemKopieren.Text")
                MenuItemEinfügenText = r.Read_ResX(Language, "MenuItemEinfügen.Text")
                MenuItemLöschenText = r.Read_ResX(Language, "MenuItemLöschen.Text")
                MenuItemAllesAuswählenText = r.Read_ResX(Language, "MenuItemAllesAuswählen.Text")
                MenuItemSuchenText = r.Read_ResX(Language, "MenuItemSuchen.Text")
                MenuItemSuchenNachText = r.Read_ResX(Language, "MenuItemSuchenNach.Text")
                MenuItemWeitersuchenText = r.Read_ResX(Language, "MenuItemWeitersuchen.Text")
                MenuItemErsetzenText = r.Read_ResX(Language, "MenuItemErsetzen.Text")
                MenuItemEinstellungenText = r.Read_ResX(Language, "MenuItemEinstellungen.Text")
                MenuItemOptionenText = r.Read_ResX(Language, "MenuItemOptionen.Text")
                MenuItemSpracheText = r.Read_ResX(Language, "MenuItemSprache.Text")
                MenuItemDeutschText = r.Read_ResX(Language, "MenuItemDeutsch.Text")
                MenuItemEnglischText = r.Read_ResX(Language, "MenuItemEnglisch.Text")
                MenuItemHilfeText = r.Read_ResX(Language, "MenuItemHilfe.Text")
                MenuItemInhaltText = r.Read_ResX(Language, "MenuItemInhalt.Text")
                MenuItemÜberDiesesProgrammText = r.Read_ResX(Language, "MenuItemÜberDiesesProgramm.Text")
                ' The remaining seven keys, the tooltips plus the ButtonAbbruch and
                ' TabPageElemente texts, come from the ToolstripButtons group. If that group
                ' failed while writing, these reads find no match.
                ButtonEinlesenMessprogrammTooltip = r.Read_ResX(Language, "ButtonEinlesenMessprogramm.Tooltip")
                ButtonSpeichernTooltip = r.Read_ResX(Language, "ButtonSpeichern.Tooltip")
                ButtonHilfeTooltip = r.Read_ResX(Language, "ButtonHilfe.Tooltip")
                ButtonAbbruchText = r.Read_ResX(Language, "ButtonAbbruch.Text")
                ButtonAbbruchTooltip = r.Read_ResX(Language, "ButtonAbbruch.Tooltip")
                TabPageElementeText = r.Read_ResX(Language, "TabPageElemente.Text")
                TabPageElementeTooltip = r.Read_ResX(Language, "TabPageElemente.Tooltip")
            Catch ex As Exception
                ' The first failing read ends the sequence. For example, a failure at the
                ' MenuItemAusschneiden read leaves Language and the first 13 texts filled, while
                ' that property and all the ones after it stay Nothing. The constructor still
                ' returns normally, so callers get a half-filled object.
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' The two-letter code that every lookup used; it is kept after construction for callers
        ''' that need to know which language the texts belong to.
        ''' </summary>
        Public Property Language As String
        ''' <summary>
        ''' Each text property is a plain auto-property that only the constructor fills. It raises
        ''' no change notification, so changing the culture means building a new instance.
        ''' </summary>
        Public Property TitleText As String
        ''' <summary>
        ''' These two hold the button captions, read from the ButtonSave.Text and ButtonPrint.Text
        ''' keys.
        ''' </summary>
        Public Property ButtonSaveText As String
        Public Property ButtonPrintText As String
        Public Property LabelMessroutineText As String
        Public Property LabelKonvertiertAmText As String
        Public Property LabelStatusDerKonvertierungText As String
        ''' <summary>
        ''' The menu texts follow the dialog's menu structure: Datei, then Bearbeiten, then
        ''' Einstellungen with the Sprache items, then Hilfe. Each property name matches its
        ''' resource key without the ".Text" suffix.
        ''' </summary>
        Public Property MenuItemDateiText As String
        Public Property MenuItemEinlesenText As String
        Public Property MenuItemSpeichernUnterText As String
        Public Property MenuItemBeendenText As String
        Public Property MenuItemBearbeitenText As String
        Public Property MenuItemRückgängigText As String
        Public Property MenuItemWiederholenText As String
        Public Property MenuItemAusschneidenText As String
        Public Property MenuItemKopierenText As String
        Public Property MenuItemEinfügenText As String
        Public Property MenuItemLöschenText As String
        Public Property MenuItemAllesAuswählenText As String
        Public Property MenuItemSuchenText As String
        Public Property MenuItemSuchenNachText As String
        Public Property MenuItemWeitersuchenText As String
        Public Property MenuItemErsetzenText As String
        Public Property MenuItemEinstellungenText As String
        Public Property MenuItemOptionenText As String
        Public Property MenuItemSpracheText As String
        Public Property MenuItemDeutschText As String
        Public Property MenuItemEnglischText As String
        Public Property MenuItemHilfeText As String
        Public Property MenuItemInhaltText As String
        Public Property MenuItemÜberDiesesProgrammText As String
        ''' <summary>
        ''' From here on, the property names ending in Tooltip hold tooltips read from keys ending
        ''' in ".Tooltip". ButtonAbbruchText and TabPageElementeText are their visible captions.
        ''' </summary>
        Public Property ButtonEinlesenMessprogrammTooltip As String
        Public Property ButtonSpeichernTooltip As String
        Public Property ButtonHilfeTooltip As String
        Public Property ButtonAbbruchText As String
        Public Property ButtonAbbruchTooltip As String
        Public Property TabPageElementeText As String
        Public Property TabPageElementeTooltip As String
    End Class
End Namespace
