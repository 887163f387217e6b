Imports System.IO
Imports CSVConverter.Common
Imports Xunit

Public Class DebugSettingsTests

    ''' <summary>
    ''' DebugSettingsReader.GetSettings reads DebugSettings.xml through XmlDeserialize: the values the
    ''' debug pane edits come back from the file.
    ''' </summary>
    <Fact>
    Public Sub XmlDeserialize_ReadsTheValuesTheDebugPaneEdits()
        Dim fileName = Path.GetTempFileName()
        Try
            File.WriteAllText(fileName, "<?xml version=""1.0""?><DebugSettings><ShowDebugControls>true</ShowDebugControls><MaxNumberOfCommands>250</MaxNumberOfCommands><OpenLogfile>true</OpenLogfile></DebugSettings>")

            Dim settings = DebugSettings.XmlDeserialize(fileName)

            Assert.True(settings.ShowDebugControls)
            Assert.Equal(250, settings.MaxNumberOfCommands)
            Assert.True(settings.OpenLogfile)
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    ''' <summary>
    ''' A file that does not parse gives Nothing, which the reader answers with the defaults instead
    ''' of failing.
    ''' </summary>
    <Fact>
    Public Sub XmlDeserialize_FileThatDoesNotParse_GivesNothing()
        Dim fileName = Path.GetTempFileName()
        Try
            File.WriteAllText(fileName, "<DebugSettings><MaxNumberOfCommands>many</MaxNumberOfCommands>")

            Assert.Null(DebugSettings.XmlDeserialize(fileName))
        Finally
            File.Delete(fileName)
        End Try
    End Sub

End Class
