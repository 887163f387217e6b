Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.EllaVel

''' <summary>
''' IXVIVAN Ipp CSV export: 002's IXVIVANIppExport reads the measured results of the active part
''' program; when it reports no error, its CSV lines are written to the file the user names.
''' </summary>
Partial Public Class MainViewModel

    Private _Command_ExportToIXVIVANIpp As RelayCommand(Of Object)
    Public ReadOnly Property Command_ExportToIXVIVANIpp As ICommand
        Get
            If _Command_ExportToIXVIVANIpp Is Nothing Then
                _Command_ExportToIXVIVANIpp = New RelayCommand(Of Object)(Sub(p)
                                                                              ' The dialog starts at the last file of this export
                                                                              ' stored in the settings.
                                                                              Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.Title.SaveAsDialog_IXVIVANIppDatei_Title, .Filter = Localize.Title.SaveAsDialog_IXVIVANIppDatei_Filter, .FileName = CSVSettings.LastSelectedIXVIVANIppDMSExportFile}
                                                                              If dialog.ShowDialog() <> True Then Return

                                                                              ' The name is copied into a local, so the worker and
                                                                              ' completion delegates use the name chosen here
                                                                              ' after the dialog is gone.
                                                                              Dim fileName As String = dialog.FileName
                                                                              ' The first delegate runs in the background with the
                                                                              ' worker and its event arguments. The second
                                                                              ' receives the finished result, and it is the one
                                                                              ' that updates StatusText and the settings.
                                                                              RunInBackground(Sub(worker, e)
                                                                                                  ' Silent: the file is named already; the export then reads the
                                                                                                  ' part program's BMWIPP header itself.
                                                                                                  Dim export As New IXVIVANIppExport(fileName, PcdApp, True, worker)
                                                                                                  ' e.Result holds the list of errors the export
                                                                                                  ' reports. The second delegate reads the same list
                                                                                                  ' back.
                                                                                                  e.Result = export.ExportToIXVIVANIpp(worker, e)
                                                                                                  ' The CSV lines are written only when the error list
                                                                                                  ' is empty. With any error, the chosen file is left
                                                                                                  ' untouched.
                                                                                                  If CType(e.Result, List(Of IXVIVANIppExport.ENUM_ERROR)).Count = 0 Then File.WriteAllLines(fileName, export.CSVLinesForExport)
                                                                                              End Sub,
                                                                                              Sub(r)
                                                                                                  ' The check for Nothing guards the cast. The status
                                                                                                  ' text shows the error names separated by commas.
                                                                                                  If r.Result IsNot Nothing Then StatusText = String.Join(", ", CType(r.Result, IEnumerable(Of IXVIVANIppExport.ENUM_ERROR)))
                                                                                                  ' The file name is remembered and the settings saved
                                                                                                  ' whether or not errors were reported.
                                                                                                  CSVSettings.LastSelectedIXVIVANIppDMSExportFile = fileName
                                                                                                  SaveConverterSettings()
                                                                                              End Sub)
                                                                          End Sub,
                                                                          Function() IsPCDConnected AndAlso CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ExportToIXVIVANIpp
        End Get
    End Property

End Class
