Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.CommonEnumerations
Imports Common.EllaVel
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' The other ways to an inspection file: the CSV file embedded in the active part program (002
''' re-creates it, 006 reads it), and a Lanromex file with its mirrored left-side features added (006).
''' </summary>
Partial Public Class MainViewModel

    Private _Command_ImportCSVFileFromComment As RelayCommand(Of Object)
    ''' <summary>
    ''' Re-creates the CSV file embedded in the part program as the file the user names, then opens it.
    ''' </summary>
    Public ReadOnly Property Command_ImportCSVFileFromComment As ICommand
        Get
            If _Command_ImportCSVFileFromComment Is Nothing Then
                _Command_ImportCSVFileFromComment = New RelayCommand(Of Object)(Sub(p)
                                                                                    ' This dialog names the CSV file that is about to be
                                                                                    ' created from the part program's comments. It does
                                                                                    ' not choose an existing file.
                                                                                    Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.MenuItems.ImportImbeddedCSVFileFromComment_Header, .Filter = "CSV|*.csv", .DefaultExt = ".csv"}
                                                                                    If dialog.ShowDialog() <> True Then Return

                                                                                    Dim fileName As String = dialog.FileName
                                                                                    ' The active part program is taken before the work
                                                                                    ' starts, so the background delegate works on the
                                                                                    ' program that was active when the command ran.
                                                                                    Dim partProgram As PCDLRN.PartProgram = PcdApp.ActivePartProgram
                                                                                    Dim features As New ClsCSVFeatures(CSVSettings, Localize)

                                                                                    RunInBackground(Sub(worker, e)
                                                                                                        ' ENUM_READ_WHAT.ALL reads the whole embedded file.
                                                                                                        ' Problems found while reading are collected in
                                                                                                        ' ErrorList rather than stopping here.
                                                                                                        Dim fromComment As New ClsImportIXVIVANIppCSVFileFromComment(partProgram, ClsImportIXVIVANIppCSVFileFromComment.ENUM_READ_WHAT.ALL, worker)
                                                                                                        If fromComment.ErrorList.Count > 0 Then
                                                                                                            ' With errors, the result is their text, joined with
                                                                                                            ' commas. No CSV file is created and nothing is
                                                                                                            ' read.
                                                                                                            e.Result = String.Join(", ", fromComment.ErrorList)
                                                                                                        ElseIf fromComment.CreateCSVFileFromComment(fileName) AndAlso
                                                                                                               features.Einlesen_CSVDatei(fileName, features, CSVSettings, ENUM_OPERATION.ViewFromNativeImportFile, worker, e) Then
                                                                                                            ' FBHE_AW is set as in the plain CSV import, so the
                                                                                                            ' lists are built in the execution order that import
                                                                                                            ' uses.
                                                                                                            features.Operation = ENUM_OPERATION.FBHE_AW
                                                                                                            features.Create_TheExecutionOrderedLists(worker, e)
                                                                                                            e.Result = True
                                                                                                        End If
                                                                                                    End Sub,
                                                                                                    Sub(r)
                                                                                                        ' The type of the result separates the two outcomes.
                                                                                                        ' A String carries the reading errors to the status
                                                                                                        ' bar, and True means the features are ready to
                                                                                                        ' show.
                                                                                                        If TypeOf r.Result Is String Then
                                                                                                            StatusText = CStr(r.Result)
                                                                                                        ElseIf True.Equals(r.Result) Then
                                                                                                            ShowFeatures(features)
                                                                                                        End If
                                                                                                    End Sub)
                                                                                End Sub,
                                                                                Function() IsPCDConnected AndAlso CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ImportCSVFileFromComment
        End Get
    End Property

    Private _Command_AddLeftFeatures As RelayCommand(Of Object)
    ''' <summary>
    ''' Writes a Lanromex file with the mirrored left-side feature after each right-side one to the
    ''' file the user names.
    ''' </summary>
    Public ReadOnly Property Command_AddLeftFeatures As ICommand
        Get
            If _Command_AddLeftFeatures Is Nothing Then
                _Command_AddLeftFeatures = New RelayCommand(Of Object)(Sub(p)
                                                                           Dim openDialog As New Microsoft.Win32.OpenFileDialog With {.Filter = "TXT, CSV|*.txt;*.csv|*.*|*.*"}
                                                                           ' The source file is chosen first and the target
                                                                           ' second. Cancelling either dialog ends the command
                                                                           ' before any work starts.
                                                                           If openDialog.ShowDialog() <> True Then Return
                                                                           Dim saveDialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.MenuItems.AddLeftFeaturesToCSVFile_Header, .Filter = "TXT, CSV|*.txt;*.csv|*.*|*.*"}
                                                                           If saveDialog.ShowDialog() <> True Then Return

                                                                           Dim fileName As String = openDialog.FileName
                                                                           Dim features As New ClsCSVFeatures(CSVSettings, Localize)
                                                                           ' The worker fills this list through
                                                                           ' CreateFile_WithAlsoTheLeftCSVFeatures. The
                                                                           ' completion delegate then writes it, after the
                                                                           ' background work has ended.
                                                                           Dim lines As New List(Of String)

                                                                           ' The result is the ENUM_IMPORT_ERRORS value the
                                                                           ' call returns.
                                                                           RunInBackground(Sub(worker, e) e.Result = features.CreateFile_WithAlsoTheLeftCSVFeatures(fileName, features, CSVSettings, lines, Localize, worker),
                                                                                           Sub(r)
                                                                                               ' Only NO_ERRORS_FOUND writes the collected lines,
                                                                                               ' using Text.Encoding.Default. On any other value
                                                                                               ' the target file is not touched.
                                                                                               If CType(r.Result, ENUM_IMPORT_ERRORS) = ENUM_IMPORT_ERRORS.NO_ERRORS_FOUND Then
                                                                                                   File.WriteAllLines(saveDialog.FileName, lines, Text.Encoding.Default)
                                                                                               Else
                                                                                                   ' The status shows the name of the import error.
                                                                                                   StatusText = r.Result.ToString()
                                                                                               End If
                                                                                           End Sub)
                                                                       End Sub,
                                                                       Function() CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_AddLeftFeatures
        End Get
    End Property

End Class
