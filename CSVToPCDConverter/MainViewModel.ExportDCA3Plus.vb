Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.ExportDCA3Plus
Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' DCA3+ export: 003 makes the header block from the opened report's lines; the marked features
''' follow as the DCA3 lines 006 reads them (CSVInputLine). The folder is kept in the settings.
''' </summary>
Partial Public Class MainViewModel

    Private _Command_ExportToDCA3Plus As RelayCommand(Of Object)
    Public ReadOnly Property Command_ExportToDCA3Plus As ICommand
        Get
            If _Command_ExportToDCA3Plus Is Nothing Then
                _Command_ExportToDCA3Plus = New RelayCommand(Of Object)(Sub(p)
                                                                            ' The dialog is preset with the last DCA3+ file from
                                                                            ' the settings, so a repeated export suggests the
                                                                            ' same target.
                                                                            Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.Title.SaveAsDialog_DCA3Plus_Title, .Filter = Localize.Title.SaveAsDialog_DCA3Plus_Filter, .FileName = CSVSettings.LastSelectedFileForExportToDCA3Plus}
                                                                            If dialog.ShowDialog() <> True Then Return

                                                                            ' The header block comes first. It is built from the
                                                                            ' lines of the imported report kept in
                                                                            ' ImportLinesFromCSVFileList, not from the marked
                                                                            ' features.
                                                                            Dim lines As New List(Of String)(New ClsExportDCA3PlusHeaderData(AllCSVFeatures.ImportLinesFromCSVFileList).HeaderLinesToExport)
                                                                            ' Only ClsCSVFeature entries are appended, each as
                                                                            ' its CSVInputLine and in execution order. Marked
                                                                            ' operations are skipped.
                                                                            lines.AddRange(From f In MarkedFeatures() Where TypeOf f Is ClsCSVFeature Select f.GetCSVFeature().CSVInputLine)
                                                                            ' WriteAllLines overwrites an existing file.
                                                                            File.WriteAllLines(dialog.FileName, lines)

                                                                            ' The file name is stored and the settings saved
                                                                            ' only after the write returned. If the write
                                                                            ' throws, the previous name is kept.
                                                                            CSVSettings.LastSelectedFileForExportToDCA3Plus = dialog.FileName
                                                                            SaveConverterSettings()
                                                                        End Sub,
                                                                        Function() AllCSVFeatures IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ExportToDCA3Plus
        End Get
    End Property

End Class
