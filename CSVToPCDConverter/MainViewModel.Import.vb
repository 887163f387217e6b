Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports CSVConverter.Viewmodel.Base

''' <summary>
''' Opening an inspection file: 006 ClsCSVFeatures.Einlesen_CSVDatei reads it with the reader of the
''' company in the settings; then the features and operations are put in execution order and shown.
''' </summary>
Partial Public Class MainViewModel

    ''' <summary>
    ''' The features and operations of the opened inspection file.
    ''' </summary>
    Public Property AllCSVFeatures As ClsCSVFeatures

    ''' <summary>
    ''' One presenter per feature or operation in execution order; the grid shows them and the
    ''' write goes through them.
    ''' </summary>
    Public Property FeaturePresenters As New List(Of ViewModelBase_Feature)

    Private _Command_ImportCSV As RelayCommand(Of Object)
    Public ReadOnly Property Command_ImportCSV As ICommand
        Get
            If _Command_ImportCSV Is Nothing Then
                _Command_ImportCSV = New RelayCommand(Of Object)(Sub(p)
                                                                     Dim dialog As New Microsoft.Win32.OpenFileDialog With {.Filter = "CSV, INS, TXT|*.csv;*.ins;*.txt|*.*|*.*"}
                                                                     If dialog.ShowDialog() <> True Then Return

                                                                     Dim fileName As String = dialog.FileName
                                                                     Dim features As New ClsCSVFeatures(CSVSettings, Localize)

                                                                     RunInBackground(Sub(worker, e)
                                                                                         If features.Einlesen_CSVDatei(fileName, features, CSVSettings, ENUM_OPERATION.ViewFromNativeImportFile, worker, e) Then
                                                                                             ' The execution order is built for the Operation of the features; the
                                                                                             ' readers leave it unset, and only FBHE_AW/FBHL_AW sort a file's features.
                                                                                             features.Operation = ENUM_OPERATION.FBHE_AW
                                                                                             features.Create_TheExecutionOrderedLists(worker, e)
                                                                                             e.Result = True
                                                                                         End If
                                                                                     End Sub,
                                                                                     Sub(r) If True.Equals(r.Result) Then ShowFeatures(features))
                                                                 End Sub,
                                                                 Function() CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ImportCSV
        End Get
    End Property

    Private Sub ShowFeatures(features As ClsCSVFeatures)
        AllCSVFeatures = features
        FeaturePresenters = features.AllCSVFeaturesAndOperationsInExecutionOrder.Select(Function(f) New ViewModelBase_Feature(f)).ToList()
        Me.Features = FeaturePresenters
        StatusText = features.ImportFileInfo?.FullName
    End Sub

    Private _Command_MarkAll As RelayCommand(Of Boolean)
    ''' <summary>
    ''' Parameter True marks every feature and operation for writing, False unmarks them.
    ''' </summary>
    Public ReadOnly Property Command_MarkAll As ICommand
        Get
            If _Command_MarkAll Is Nothing Then
                _Command_MarkAll = New RelayCommand(Of Boolean)(Sub(mark)
                                                                    For Each presenter In FeaturePresenters
                                                                        presenter.FeatureOrOperation.IsMarkedForWriteIt = mark
                                                                    Next
                                                                    Me.Features = FeaturePresenters.ToList()
                                                                End Sub,
                                                                Function() AllCSVFeatures IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_MarkAll
        End Get
    End Property

End Class
