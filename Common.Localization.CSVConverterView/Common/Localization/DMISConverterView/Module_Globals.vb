' Builds German and English .resx files for the DMIS converter's dialog texts under the user's
' roaming application-data folder, and reads single strings back out of them. StringRes's
' constructor makes sure the folder exists. It then opens a ResXResourceWriter on each language's
' file in turn and hands it to DialogResources, whose constructor adds the main-dialog, toolstrip
' and configuration entries; the writer is closed afterwards. Localize and
' LocalizeConfigurationsDialog turn a CultureInfo into its two-letter code and fetch display texts
' by key. Most steps catch their own exceptions and show them in a warning message box instead of
' rethrowing, so later steps still run.
Imports Common.Localization.CSVConverterView
Imports System.Windows

Namespace Global.Common.Localization.DMISConverterView

    ''' <summary>
    ''' Does all its work in the constructor, writing into a writer it does not own; the entries
    ''' only reach disk when the caller closes that writer, as Make_ResX does right after
    ''' construction.
    ''' </summary>
    Public Class DialogResources

        Private Property w As System.Resources.ResXResourceWriter
        Private Property Language As String

        Public Sub New(ByVal _w As System.Resources.ResXResourceWriter, ByVal _Language As String)
            ' Used as the message box caption, so a shown error says which class and member raised
            ' it.
            Dim FM_Name As String = $"{NameOf(DMISConverterView)} {NameOf(DialogResources)} - {"Sub New()"}"
            Try
                w = _w
                Language = _Language
                ' The call order sets the order of entries in the file, but lookups are by key, so
                ' it does not affect reading. Each of the three functions catches its own
                ' exceptions, so a failure in one still lets the others add their entries.
                DialogMain()
                ToolstripButtons()
                DialogConfigurations()

            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Adds the main window's title, button, label and menu texts. A language other than "de"
        ''' or "en" adds nothing and still returns True; False is returned only when AddResource
        ''' throws.
        ''' </summary>
        Private Function DialogMain() As Boolean
            Dim Result As Boolean = False
            Dim FM_Name As String = $"{NameOf(DialogResources)} - {NameOf(DialogMain)}"
            Try
                ' Both branches use identical keys with different values, so the same key works
                ' against either file. For example, "ButtonSave.Text" holds "Speichern" in the de
                ' file and "Save" in the en file.
                Select Case Language
                    Case "de"
                        w.AddResource("Title", "DMIS Konverter")
                        w.AddResource("ButtonSave.Text", "Speichern")
                        w.AddResource("ButtonPrint.Text", "Drucken")
                        w.AddResource("LabelMessroutine.Text", "Messroutine")
                        w.AddResource("LabelKonvertiertAm.Text", "Konvertiert am")
                        w.AddResource("LabelStatusDerKonvertierung.Text", "Status der Konvertierung")
                        w.AddResource("MenuItemEinlesen.Text", "Einlesen")
                        w.AddResource("MenuItemSpeichernUnter.Text", "Speichern unter")
                        w.AddResource("MenuItemBeenden.Text", "Beenden")
                        w.AddResource("MenuItemBearbeiten.Text", "Bearbeiten")
                        w.AddResource("MenuItemRückgängig.Text", "Rückgängig")
                        w.AddResource("MenuItemWiederholen.Text", "Wiederholen")
                        w.AddResource("MenuItemSuchenNach.Text", "Suchen nach")
                        w.AddResource("MenuItemAusschneiden.Text", "Ausschneiden")
                        w.AddResource("MenuItemEinstellungen.Text", "Einstellungen")
                        w.AddResource("MenuItemOptionen.Text", "Optionen")
                        w.AddResource("MenuItemSprache.Text", "Sprache")
                        w.AddResource("MenuItemEnglisch.Text", "Englisch")
                        w.AddResource("MenuItemDeutsch.Text", "Deutsch")
                        w.AddResource("MenuItemAllesAuswählen.Text", "Alles auswählen")
                        w.AddResource("MenuItemKopieren.Text", "Kopieren")
                        w.AddResource("MenuItemEinfügen.Text", "Einfügen")
                        w.AddResource("MenuItemLöschen.Text", "Löschen")
                        w.AddResource("MenuItemSuchen.Text", "Suchen")
                        w.AddResource("MenuItemWeitersuchen.Text", "Weitersuchen")
                        w.AddResource("MenuItemErsetzen.Text", "Ersetzen")
                        w.AddResource("MenuItemÜberDiesesProgramm.Text", "Über dieses Programm")
                        w.AddResource("MenuItemHilfe.Text", "Hilfe")
                        w.AddResource("MenuItemDatei.Text", "Datei")
                        w.AddResource("MenuItemInhalt.Text", "Inhalt")
                    Case "en"
                        w.AddResource("Title", "DMIS Converter")
                        w.AddResource("ButtonSave.Text", "Save")
                        w.AddResource("ButtonPrint.Text", "Print")
                        w.AddResource("LabelMessroutine.Text", "Meas. routine")
                        w.AddResource("LabelKonvertiertAm.Text", "Converted at")
                        w.AddResource("LabelStatusDerKonvertierung.Text", "Status of conversion")
                        w.AddResource("MenuItemEinlesen.Text", "Import")
                        w.AddResource("MenuItemSpeichernUnter.Text", "Save as")
                        w.AddResource("MenuItemBeenden.Text", "Exit")
                        w.AddResource("MenuItemBearbeiten.Text", "Edit")
                        w.AddResource("MenuItemRückgängig.Text", "Undo")
                        w.AddResource("MenuItemWiederholen.Text", "Redo")
                        w.AddResource("MenuItemSuchenNach.Text", "search for")
                        w.AddResource("MenuItemAusschneiden.Text", "Cut")
                        w.AddResource("MenuItemEinstellungen.Text", "Settings")
                        w.AddResource("MenuItemOptionen.Text", "Options")
                        w.AddResource("MenuItemSprache.Text", "Language")
                        w.AddResource("MenuItemEnglisch.Text", "English")
                        w.AddResource("MenuItemDeutsch.Text", "German")
                        w.AddResource("MenuItemAllesAuswählen.Text", "Select all")
                        w.AddResource("MenuItemKopieren.Text", "Copy")
                        w.AddResource("MenuItemEinfügen.Text", "Paste")
                        w.AddResource("MenuItemLöschen.Text", "Delete")
                        w.AddResource("MenuItemSuchen.Text", "Find")
                        w.AddResource("MenuItemWeitersuchen.Text", "Find next")
                        w.AddResource("MenuItemErsetzen.Text", "Replace")
                        w.AddResource("MenuItemÜberDiesesProgramm.Text", "About this program")
                        w.AddResource("MenuItemHilfe.Text", "Help")
                        w.AddResource("MenuItemDatei.Text", "File")
                        w.AddResource("MenuItemInhalt.Text", "Content")
                End Select
                Result = True
            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Adds the single label text that LocalizeConfigurationsDialog later reads under
        ''' "LabelAvailableConfigurations.Text". Unknown languages are handled the same way as in
        ''' DialogMain.
        ''' </summary>
        Private Function DialogConfigurations() As Boolean
            Dim Result As Boolean = False
            Dim FM_Name As String = $"{NameOf(DialogResources)} - {NameOf(DialogConfigurations)}"
            Try
                Select Case Language
                    Case "de"
                        w.AddResource("LabelAvailableConfigurations.Text", "Vorhandene Konfigurationen")
                    Case "en"
                        w.AddResource("LabelAvailableConfigurations.Text", "Available configurations")
                End Select
                Result = True
            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Adds toolbar and tab texts. Tooltips use a ".Tooltip" key suffix next to the ".Text"
        ''' keys, so one control can have both, as ButtonAbbruch and TabPageElemente do.
        ''' </summary>
        Private Function ToolstripButtons() As Boolean
            Dim Result As Boolean = False
            Dim FM_Name As String = $"{NameOf(DialogResources)} - {NameOf(ToolstripButtons)}"
            Try
                Select Case Language
                    Case "de"
                        w.AddResource("ButtonEinlesenMessprogramm.Tooltip", "Einlesen der Messroutine")
                        w.AddResource("ButtonSpeichern.Tooltip", "Speichern")
                        w.AddResource("ButtonHilfe.Tooltip", "Hilfe")
                        w.AddResource("ButtonAbbruch.Tooltip", "Bricht die Konvertierung des Messprogrammes ab")
                        w.AddResource("ButtonAbbruch.Text", "Konvertierung abbrechen")
                        w.AddResource("TabPageElemente.Text", "Elemente")
                        w.AddResource("TabPageElemente.Tooltip", "Zeigt die Autoelemente und das Ergebnis ihrer Konvertierung (Ok oder Fehler)")

                    Case "en"
                        w.AddResource("ButtonEinlesenMessprogramm.Tooltip", "Import measurement routine")
                        w.AddResource("ButtonSpeichern.Tooltip", "Save")
                        w.AddResource("ButtonHilfe.Tooltip", "Help")
                        w.AddResource("ButtonAbbruch.Tooltip", "Cancel the concersion of the measurement routine")
                        w.AddResource("ButtonAbbruch.Text", "Cancel conversion")
                        w.AddResource("TabPageElemente.Text", "Elements")
                        w.AddResource("TabPageElemente.Tooltip", "Shows the converted auto features and the result of their translation (ok or error)")
                End Select
                Result = True
            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
            Return Result
        End Function

    End Class

    ''' <summary>
    ''' Writes both language files anew each time it is constructed, then serves lookups from them
    ''' through Read_ResX.
    ''' </summary>
    Public Class StringRes

        ''' <summary>
        ''' Field initializers run before the constructor body, so the folder path
        ''' (AppData\CompanyName\ProductName, taken from the Windows Forms application attributes)
        ''' and the file paths below are fixed before any file is written.
        ''' </summary>
        Dim DI As New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Forms.Application.CompanyName & "\" & Forms.Application.ProductName)
        Dim MakeRESX_de As String = DI.FullName & "\DMISConverter.de.resx"
        Dim MakeRESX_en As String = DI.FullName & "\DMISConverter.en.resx"
        ''' <summary>
        ''' The read paths equal the write paths, so Read_ResX reads exactly the files that
        ''' Make_ResX produced in this constructor.
        ''' </summary>
        Dim ReadRESX_de As String = MakeRESX_de
        Dim ReadRESX_en As String = MakeRESX_en

        Sub New()

            Dim FM_Name As String = $"{NameOf(DMISConverterView)} {NameOf(StringRes)} - {"Sub New()"}"

            Try
                ' The folder must exist before a ResXResourceWriter is opened on a file path
                ' inside it.
                If DI.Exists = False Then DI.Create()

                ' German is written before English. Each call catches its own errors, so a failure
                ' on the German file still lets the English file be written.
                Make_ResX("de")
                Make_ResX("en")

            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try

        End Sub

        ''' <summary>
        ''' Picks the target file from the language code, lets DialogResources fill the writer, then
        ''' closes it to produce the file.
        ''' </summary>
        Private Sub Make_ResX(ByVal _Language As String)
            Dim FM_Name As String = $"{NameOf(StringRes)} - {NameOf(Make_ResX)}"
            Try

                Dim w As System.Resources.ResXResourceWriter = Nothing

                Select Case _Language
                    Case "de"
                        w = New System.Resources.ResXResourceWriter(MakeRESX_de)

                    Case "en"
                        w = New System.Resources.ResXResourceWriter(MakeRESX_en)

                    ' An unsupported code throws before any writer exists; the catch below shows
                    ' the message, and no file is created for that code.
                    Case Else
                        Throw New Exception("Not yet supported: " & _Language)
                End Select

                ' The instance is not kept; its constructor has already added every entry by the
                ' time it returns.
                Dim DialogTexts As New DialogResources(w, _Language)

                ' Closing generates the XML and writes the file. If an exception occurs before
                ' this line, the writer is left unclosed and the file is not produced.
                w.Close()


            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the file on every call and enumerates its entries in file order until a key
        ''' matches, returning the value's text. Any code other than "de" reads the English file, so
        ''' Read_ResX("fr", "Title") returns "DMIS Converter". There is no catch here, so errors
        ''' from opening or parsing the file go to the caller.
        ''' </summary>
        Public Function Read_ResX(ByVal language As String, ByVal key As String) As String
            Dim r As System.Resources.ResXResourceReader
            Select Case language
                Case "de"
                    r = New System.Resources.ResXResourceReader(ReadRESX_de)
                Case "en"
                    r = New System.Resources.ResXResourceReader(ReadRESX_en)
                Case Else
                    r = New System.Resources.ResXResourceReader(ReadRESX_en)

            End Select

            Dim ResxValue As DictionaryEntry
            For Each ResxValue In r

                ' Plain string equality is used, so the match is case-sensitive and the first
                ' matching entry wins.
                If ResxValue.Key.ToString = key Then
                    Read_ResX = ResxValue.Value.ToString
                    Exit Function
                End If
            Next

            r.Close()
            ' A missing key yields an empty string rather than Nothing, so callers can bind the
            ' result directly.
            Read_ResX = ""
        End Function

    End Class

    ''' <summary>
    ''' Groups the localized text holders for each dialog, all built for one culture.
    ''' </summary>
    Public Class Localize

        Private Shared LocalizedAPP As Localize
        ''' <summary>
        ''' Both holders get the same culture. If the first constructor throws an exception out,
        ''' LocalizedConfigurationsDialog is left as Nothing.
        ''' </summary>
        Public Sub New(ByVal _Culture As Globalization.CultureInfo)
            Dim FM_Name As String = $"{NameOf(DMISConverterView)} {NameOf(Localize)} - {"Sub New()"}"

            Try

                '* MainDialog
                LocalizedMainDialog = New LocalizeMainDialog(_Culture)
                '*******************************************
                '* Available Configurations
                LocalizedConfigurationsDialog = New LocalizeConfigurationsDialog(_Culture)
                '*******************************************

            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)

            End Try
        End Sub

        Public Property LocalizedMainDialog As LocalizeMainDialog
        Public Property LocalizedConfigurationsDialog As LocalizeConfigurationsDialog

    End Class

    ''' <summary>
    ''' Reads the configurations dialog's label text for the culture once, at construction time.
    ''' </summary>
    Public Class LocalizeConfigurationsDialog

        Public Sub New(ByVal _Culture As Globalization.CultureInfo)
            Dim FM_Name As String = $"{NameOf(DMISConverterView)} {NameOf(LocalizeMainDialog)} - {"Sub New()"}"

            Try

                '*******************************************
                '* Available Configurations
                '* -----------------------
                Language = _Culture.TwoLetterISOLanguageName
                ' TwoLetterISOLanguageName turns a culture such as de-DE into "de", which matches
                ' the codes the files are written under. The lookup goes through the shared
                ' Module_Globals.m_ResDMIS.
                LabelAvailableConfigurationsText = Module_Globals.m_ResDMIS.Read_ResX(Language, "LabelAvailableConfigurations.Text")
                '*******************************************

            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                FM_Name,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)

            End Try
        End Sub

        Public Property LabelAvailableConfigurationsText As String

        Public Property Language As String

    End Class

End Namespace
