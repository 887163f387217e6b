Imports System.IO
Imports System.Resources
Imports Common.Localization.CSVConverterView.Localize
Imports Xunit

' Read_ResX of the CSV converter's string tables: the language code picks the file, unknown codes
' read the English one. (Make_ResX ends in helpers whose Catch shows a WPF message box, so the
' tables are written here with the same writer, at the paths StringRes reads.)
Public Class StringResTests
    Private Shared ReadOnly Res As StringRes = WriteTables()

    Private Shared Function WriteTables() As StringRes
        Dim dir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" &
                            System.Windows.Forms.Application.CompanyName & "\" & System.Windows.Forms.Application.ProductName
        Directory.CreateDirectory(dir)
        For Each lang In {"de-DE", "en-GB", "cs-CZ"}
            Using w As New ResXResourceWriter(dir & "\CSVKonverter." & lang & ".resx")
                w.AddResource("btn_Cancel.Text", "Cancel " & lang)
            End Using
        Next
        Return New StringRes(Nothing)
    End Function

    <Fact>
    Public Sub EachLanguageCodeReadsItsFile()
        Assert.Equal("Cancel de-DE", Res.Read_ResX("de", "btn_Cancel.Text"))
        Assert.Equal("Cancel en-GB", Res.Read_ResX("gb", "btn_Cancel.Text"))
        Assert.Equal("Cancel en-GB", Res.Read_ResX("en", "btn_Cancel.Text"))
        Assert.Equal("Cancel cs-CZ", Res.Read_ResX("cz", "btn_Cancel.Text"))
        ' ViewModel.Localize keeps Czech as "cs".
        Assert.Equal("Cancel cs-CZ", Res.Read_ResX("cs", "btn_Cancel.Text"))
    End Sub

    <Fact>
    Public Sub UnknownLanguageReadsEnglishAndUnknownKeyIsEmpty()
        Assert.Equal("Cancel en-GB", Res.Read_ResX("fr", "btn_Cancel.Text"))
        Assert.Equal("Cancel en-GB", Res.Read_ResX(Nothing, "btn_Cancel.Text"))
        Assert.Equal("", Res.Read_ResX("de", "no.such.key"))
    End Sub
End Class
