' Writes German and English message, caption and button strings into two .resx files in the user's
' application data folder, then looks up single strings from them by key. The constructor makes
' sure the folder exists and calls Make_ResX once for "de" and once for "gb". Each call opens a
' writer on that language's file, fills it through Localize_TaskDialog and closes it, which writes
' the file. Every new instance rewrites both files before Read_ResX can read them.
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Windows.Forms

Module Localization
 
Class StringRes

    ''' <summary>
    ''' The folder is ApplicationData\CompanyName\ProductName, with both names taken from the
    ''' running Windows Forms application. Field initializers run before the constructor body, so
    ''' this path is set before it is checked and created.
    ''' </summary>
    Dim DI As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Application.CompanyName & "\" & Application.ProductName)
    Dim MakeRESX_de As String = DI.FullName & "\ProcessIPDFile.de-DE.resx"
    Dim MakeRESX_gb As String = DI.FullName & "\ProcessIPDFile.en-GB.resx"

    ''' <summary>
    ''' These read paths are the same files as the write paths above, so Read_ResX finds what the
    ''' constructor just wrote.
    ''' </summary>
    Dim ReadRESX_de As String = DI.FullName & "\ProcessIPDFile.de-DE.resx"
    Dim ReadRESX_gb As String = DI.FullName & "\ProcessIPDFile.en-GB.resx"
    Public Sub New()

        If DI.Exists = False Then DI.Create()

        Make_ResX("de")
        Make_ResX("gb")

    End Sub

    ''' <summary>
    ''' Scans the entries in order and returns the value of the first whose key matches exactly. A
    ''' key that is not found gives an empty string.
    ''' </summary>
    Public Function Read_ResX(ByVal language As String, ByVal key As String) As String
        Dim rs As ResXResourceReader
        Select Case language
            Case "de"
                rs = New ResXResourceReader(ReadRESX_de)
            Case "gb"
                rs = New ResXResourceReader(ReadRESX_gb)
            ' Any language other than "de" reads the English file.
            Case Else
                rs = New ResXResourceReader(ReadRESX_gb)
        End Select


        For Each entry As DictionaryEntry In rs
            If entry.Key.ToString = key Then
                Read_ResX = entry.Value.ToString
                Exit Function
            End If
        Next
        rs.Close()
        Read_ResX = ""
    End Function

    ''' <summary>
    ''' Any value other than "de" writes the en-GB file. Only "de" and "gb" match a case in
    ''' Localize_TaskDialog, so any other value writes that file with no entries.
    ''' </summary>
    Public Sub Make_ResX(ByVal curLanguage As String)
        Dim rw As ResXResourceWriter = Nothing
        Select Case curLanguage
            Case "de"
                rw = New ResXResourceWriter(MakeRESX_de)
            Case Else
                rw = New ResXResourceWriter(MakeRESX_gb)
        End Select
        If Not rw Is Nothing Then
            Localize_TaskDialog(rw, curLanguage)
            rw.Close()
        End If

    End Sub

    ''' <summary>
    ''' Both languages add the same keys, so a key passed to Read_ResX resolves in either file.
    ''' </summary>
    Public Sub Localize_TaskDialog(ByRef w As ResXResourceWriter, ByVal sLanguage As String)
        Select Case sLanguage
            Case "de"
                w.AddResource("Message_IPDFileIsMissing.Message", "Die IPD Technologiedatei fehlt. Bitte eine Technologiedatei zuweisen.")
                w.AddResource("Message_IPDFileIsMissing.Caption", "IPD Technologiedatei fehlt")
                ' vbCrLf puts line breaks inside the stored text, so the expanded info shows as
                ' four lines.
                w.AddResource("Message_IPDFileIsMissing.ExpandedInfo", "Die IPD Datei liefert die Standardparameter" & vbCrLf &
                              "der einzelnen Elemente. Wenn die Standardparameter" & vbCrLf &
                              "nicht explizit zugewiesen sind, werden die Messelemente" & vbCrLf &
                              "mit den zuletzt benutzten Parametern geschrieben.")

                w.AddResource("Button_AssignIPDFile.Text", "IPD Technologie-Datei zuweisen")
                w.AddResource("Button_ImportWithoutIPDFile.Text", "Einlesen ohne Technologie-Datei")
                w.AddResource("FileNotFound", "Die Datei wurde nicht gefunden.")
                w.AddResource("msgFileNotFound", "Datei nicht gefunden")
                w.AddResource("msgNoIPDFileDefine", "Es ist keine IPD Technologiedatei zugewiesen.")
                w.AddResource("msgNoIPDFileDefineCaption", "Keine IPD Technologiedatei")


            Case "gb"
                w.AddResource("Message_IPDFileIsMissing.Message", "IPD technology file is missing. Please assign a technology file.")
                w.AddResource("Message_IPDFileIsMissing.Caption", "IPD technology file is missing")
                w.AddResource("Message_IPDFileIsMissing.ExpandedInfo", "The IPD file contains the standard parameters" & vbCrLf &
                                          "of the single features. If the standard parameters" & vbCrLf &
                                          "are not explicitly assigned, the features will" & vbCrLf &
                                          "be written with the last parameters that were in use.")

                w.AddResource("Button_AssignIPDFile.Text", "Assign a IPD technology file")
                w.AddResource("Button_ImportWithoutIPDFile.Text", "Import without IPD technology file")
                w.AddResource("FileNotFound", "The file was not found.")
                w.AddResource("msgFileNotFound", "File not found")
                w.AddResource("msgNoIPDFileDefine", "No IPD technology file is assigned.")
                w.AddResource("msgNoIPDFileDefineCaption", "No IPD technology file")

        End Select
    End Sub
End Class

End Module
