Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.ExportToIGES

''' <summary>
''' IGES export: 019's clsExportToIges makes the global-section records of an IGES file, written to
''' the file the user names.
''' </summary>
Partial Public Class MainViewModel

    Private _Command_ExportToIGES As RelayCommand(Of Object)
    Public ReadOnly Property Command_ExportToIGES As ICommand
        Get
            If _Command_ExportToIGES Is Nothing Then
                _Command_ExportToIGES = New RelayCommand(Of Object)(Sub(p)
                                                                        ' DefaultExt appends .igs when the user gives no
                                                                        ' extension. CanExecute only checks IsBusy, so this
                                                                        ' export needs no opened inspection file.
                                                                        Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.MenuItems.ExportToIGSFile_Header, .Filter = "IGES|*.igs;*.iges", .DefaultExt = ".igs"}
                                                                        If dialog.ShowDialog() <> True Then Return

                                                                        Dim export As New clsExportToIges()
                                                                        ' Only the file name, without its folder, goes into
                                                                        ' the header, so the IGES global section records the
                                                                        ' bare name.
                                                                        export.Header.FileName = Path.GetFileName(dialog.FileName)
                                                                        Dim lines As List(Of String) = export.CreateIGESFormattedHeaderLines()
                                                                        ' When the exporter returns no list, nothing is
                                                                        ' written and no file is created.
                                                                        If lines IsNot Nothing Then File.WriteAllLines(dialog.FileName, lines)
                                                                    End Sub,
                                                                    Function() Not IsBusy)
            End If
            Return _Command_ExportToIGES
        End Get
    End Property

End Class
