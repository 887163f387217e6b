' Keeps German and English message texts in two .resx files under the user's roaming application
' data folder and serves lookups from them. Building an instance creates the folder if needed and
' rewrites both files from the literals in Make_ResX, so any edits to the files on disk are
' replaced. Read_ResX then picks the file by a two-letter language code and scans it for a key.
' Both files must carry the same set of keys, or a lookup returns an empty string in one language.
Imports System.IO
Imports System.Resources
Imports System.Windows

Namespace PCDConnectRessources
    Public Class StringRes
        ''' <summary>
        ''' This is set once in the constructor, and all four file paths below are built from it.
        ''' </summary>
        ReadOnly DI As DirectoryInfo
        Dim MakeRESX_de As String
        Dim MakeRESX_gb As String
        ''' <summary>
        ''' The read paths equal the write paths, so Read_ResX opens exactly the files that
        ''' Make_ResX generates.
        ''' </summary>
        Dim ReadRESX_de As String
        Dim ReadRESX_gb As String

        Public Sub New()
            ' Paths are joined with a literal backslash. The folder is the roaming application
            ' data folder, then the assembly's company name, then its product name.
            DI = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\" + My.Application.Info.CompanyName + "\" + My.Application.Info.ProductName)
            MakeRESX_de = DI.FullName + "\" + "PCDConnect.de-DE.resx"
            MakeRESX_gb = DI.FullName + "\" + "PCDConnect.en-GB.resx"

            ReadRESX_de = DI.FullName + "\" + "PCDConnect.de-DE.resx"
            ReadRESX_gb = DI.FullName + "\" + "PCDConnect.en-GB.resx"
            ' Any failure here, such as an unwritable folder, is swallowed. Construction then
            ' succeeds even if no file was written, and later Read_ResX calls throw instead. If
            ' the German file fails, the English one is not attempted.
            Try
                If Not DI.Exists Then DI.Create()
                ' Each call overwrites the existing file, so both languages are regenerated on
                ' every construction.
                Make_ResX("de")
                Make_ResX("gb")
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns the value of the first entry whose key equals the given key, or an empty string
        ''' if none matches. Every call opens and scans the whole file again.
        ''' </summary>
        Public Function Read_ResX(language As String, key As String) As String
            Dim resxReader As ResXResourceReader

            ' The language is matched against lower-case codes. "de" selects German, while "gb",
            ' "en" and any other value, for example "fr", fall back to the English file.
            Select Case language
                Case "de"
                    resxReader = New ResXResourceReader(ReadRESX_de)
                Case "gb", "en"
                    resxReader = New ResXResourceReader(ReadRESX_gb)
                Case Else
                    resxReader = New ResXResourceReader(ReadRESX_gb)
            End Select

            Dim dictionayEntry As DictionaryEntry

            ' Values are returned through ToString. Make_ResX writes only string values, so the
            ' stored text comes back unchanged.
            For Each dictionayEntry In resxReader

                If dictionayEntry.Key.ToString() = key Then
                    Return dictionayEntry.Value.ToString()
                End If
            Next

            resxReader.Close()

            ' This is reached only when the key is absent. Callers get an empty string rather than
            ' an exception, so a missing key shows up as blank text.
            Return ""

        End Function

        ''' <summary>
        ''' Only "de" and "gb" are accepted. Unlike Read_ResX, "en" is not accepted, and like any
        ''' other code it leaves without writing anything.
        ''' </summary>
        Public Sub Make_ResX(language As String)
            Dim resx As ResXResourceWriter

            Select Case language
                Case "de"
                    resx = New ResXResourceWriter(MakeRESX_de)
                Case "gb"
                    resx = New ResXResourceWriter(MakeRESX_gb)
                Case Else
                    Exit Sub
            End Select

            If language = "de" Then
                ' Datei zum Schreiben erzeugen
                With resx
                    ' Each key added here needs a matching entry in the "gb" branch below.
                    ' vbNewLine inserts the line breaks of the multi-line messages.
                    .AddResource("msgPCDMISCaption", "Status PC-DMIS")
                    .AddResource("msgPCDMISIsNotRunning", "PC-DMIS läuft nicht auf diesem Rechner." + vbNewLine + vbNewLine + "Diese Anwendung benutzt die PC-DMIS Automation" + vbNewLine + "und kann nicht ausgeführt werden ohne das PC-DMIS läuft." + vbNewLine + vbNewLine + "Bitte starten Sie PC-DMIS.")
                    .AddResource("msgPCDMISIsRunningButHandleNotAccessible", "PC-DMIS läuft zwar auf diesem Rechner," + vbNewLine + "aber die Prozess-Handle ist nicht zugänglich." + vbNewLine + vbNewLine + "Bitte PC-DMIS und diese Anwendung unter dem gleichen Benutzer starten.")
                    .AddResource("msgPCDMISNoActivePP", "Kein aktives Messprogramm geöffnet." + vbNewLine + vbNewLine + "Diese Anwendung benutzt die PC-DMIS Automation" + vbNewLine + "und setzt voraus, dass ein Messprogramm geöffnet ist in das" + vbNewLine + "geschrieben werden kann" + vbNewLine + vbNewLine + "Öffnen Sie ein Messprogramm.")
                    .AddResource("msgPCDMISCannotConnect", "Fehler bei Verbinden." + vbNewLine + vbNewLine + "Die Verbindung zu PC-DMIS kann nicht hergestellt werden.")
                    .AddResource("msgPCDMISProcessNotFound", "PC-DMIS Prozess nicht gefunden." + vbNewLine + vbNewLine + "Bitte starten Sie PC-DMIS.")
                    .AddResource("msgPCDMISCannotConnect_PCDIs64Bit_PRTIs32Bit", "Fehler beim Verbinden." + vbNewLine + vbNewLine + "Die Verbindung zu PC-DMIS kann nicht hergestellt werden." + vbNewLine + vbNewLine + "PC-DMIS läuft als 64-Bit Prozess während der Automation Client als 32-Bit Prozess läuft.")
                    .AddResource("msgPCDMISCannotConnect_PCDIs32Bit_PRTIs64Bit", "Fehler beim Verbinden." + vbNewLine + vbNewLine + "Die Verbindung zu PC-DMIS kann nicht hergestellt werden." + vbNewLine + vbNewLine + "PC-DMIS läuft als 32-Bit Prozess während der Automation Client als 64-Bit Prozess läuft.")
                    .AddResource("msgPCDMISIsConnected", "Mit PC-DMIS verbunden")
                    .AddResource("msgPCDMISIsNotConnected", "Nicht mit PC-DMIS verbunden")

                    .AddResource("msgPCDMISIsPPOpen", "Mit Messroutine verbunden")
                    .AddResource("msgPCDMISIsPPNotOpen", "Nicht mit Messroutine verbunden")

                    .AddResource("msgPCDMISIsNotConnected_PCDIs32Bit_PRTIs64Bit", "PC-DMIS läuft als 32-Bit Prozess während der Automation Client als 64-Bit Prozess läuft")
                    .AddResource("msgPCDMISIsNotConnected_PCDIs64Bit_PRTIs32Bit", "PC-DMIS läuft als 64-Bit Prozess während der Automation Client als 32-Bit Prozess läuft")

                    .AddResource("msgPCDAndClientInDifferentRoles", "Bitte PC-DMIS und diesen Automation Client vom gleichen Benutzer starten")
                    .AddResource("msgBitteMessprogrammÖffnen", "Bitte ein Messprgramm öffnen")
                    .AddResource("msgReady", "Fertig")

                    .AddResource("msgIsUnsupportedProcessRunning", "Folgender Process verhindert das die Verbindung zu PC-DMIS hergestellt werden kann")

                    ' This key contains a dot, but Read_ResX matches it as a plain string like any
                    ' other key.
                    .AddResource("PCDConnectSwitch.Tooltip", "Mit PC-DMIS verbinden")

                    ' Close generates the file from the added entries, so the last AddResource
                    ' must come before it.
                    .Close()
                End With

            ElseIf language = "gb" Then
                ' Datei zum Schreiben erzeugen
                With resx
                    ' These are the same keys as the German branch, in the same order, so both
                    ' files answer the same lookups.
                    .AddResource("msgPCDMISCaption", "Status PC-DMIS")
                    .AddResource("msgPCDMISIsNotRunning", "PC-DMIS is not running on this machine." + vbNewLine + vbNewLine + "This application is using PC-DMIS automation" + vbNewLine + "and can not execute without having PC-DMIS running." + vbNewLine + vbNewLine + "Start PC-DMIS first and try again.")
                    .AddResource("msgPCDMISIsRunningButHandleNotAccessible", "PC-DMIS is running on this machine," + vbNewLine + "but its process handle is not accessible." + vbNewLine + vbNewLine + "Please start PC-DMIS and this application from the same user.")
                    .AddResource("msgPCDMISNoActivePP", "No active part program found." + vbNewLine + vbNewLine + "This application is using PC-DMIS automation" + vbNewLine + "and expects that a part program is active to write to." + vbNewLine + vbNewLine + "Open a part program and try again")
                    .AddResource("msgPCDMISCannotConnect", "Cannot connect." + vbNewLine + vbNewLine + "Cannot get the connection to PC-DMIS.")
                    .AddResource("msgPCDMISProcessNotFound", "PC-DMIS process not found." + vbNewLine + vbNewLine + "Please start PC-DMIS.")
                    .AddResource("msgPCDMISCannotConnect_PCDIs64Bit_PRTIs32Bit", "Cannot connect." + vbNewLine + vbNewLine + "Cannot get the connection to PC-DMIS." + vbNewLine + vbNewLine + "PC-DMIS runs as 64-bit process while the automation client is a 32-bit process.")
                    .AddResource("msgPCDMISCannotConnect_PCDIs32Bit_PRTIs64Bit", "Cannot connect." + vbNewLine + vbNewLine + "Cannot get the connection to PC-DMIS." + vbNewLine + vbNewLine + "PC-DMIS runs as 32-bit process while the automation client is a 64-bit process.")
                    .AddResource("msgPCDMISIsConnected", "Connected with PC-DMIS")
                    .AddResource("msgPCDMISIsNotConnected", "Not connected with PC-DMIS")

                    .AddResource("msgPCDMISIsPPOpen", "Connected with measurement routine")
                    .AddResource("msgPCDMISIsPPNotOpen", "Not connected with measurement routine")

                    .AddResource("msgPCDMISIsNotConnected_PCDIs32Bit_PRTIs64Bit", "PC-DMIS runs as 32-bit process while the automation client is a 64-bit process")
                    .AddResource("msgPCDMISIsNotConnected_PCDIs64Bit_PRTIs32Bit", "PC-DMIS runs as 64-bit process while the automation client is a 32-bit process")

                    .AddResource("msgPCDAndClientInDifferentRoles", "Please launch PC-DMIS and this automation client from the same user")
                    .AddResource("msgBitteMessprogrammÖffnen", "Please open a measurement routine")
                    .AddResource("msgReady", "Ready")

                    .AddResource("msgIsUnsupportedProcessRunning", "This running process prevents that the connection to PC-DMIS can be established")

                    .AddResource("PCDConnectSwitch.Tooltip", "Connect with PC-DMIS")
                    ' Closing writes the English file. An exception before this point leaves the
                    ' file unwritten, and the constructor's empty Catch leaves it unreported.
                    .Close()
                End With
            End If
        End Sub
    End Class
End Namespace
