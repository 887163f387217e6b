Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Xunit

' The texts IPDFile shows when the IPD file is missing or not defined: its StringRes writes them
' (de-DE and en-GB files) on construction and Read_ResX reads them back.
Public Class LocalizationTests
    Private Shared ReadOnly Res As New Localization.StringRes()

    <Theory>
    <InlineData("de", "FileNotFound", "Die Datei wurde nicht gefunden.")>
    <InlineData("de", "msgNoIPDFileDefineCaption", "Keine IPD Technologiedatei")>
    <InlineData("gb", "msgFileNotFound", "File not found")>
    <InlineData("gb", "msgNoIPDFileDefine", "No IPD technology file is assigned.")>
    Public Sub TheMessagesOfIPDFileAreWritten(lang As String, key As String, text As String)
        Assert.Equal(text, Res.Read_ResX(lang, key))
    End Sub

    <Fact>
    Public Sub OtherLanguagesReadEnglish()
        Assert.Equal("IPD technology file is missing", Res.Read_ResX("cz", "Message_IPDFileIsMissing.Caption"))
    End Sub
End Class
