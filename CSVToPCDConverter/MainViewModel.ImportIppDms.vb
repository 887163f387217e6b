Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports IppDMSServiceLibraryNS.IppDMSwh

''' <summary>
''' Opening an I++ DMS inspection plan: 012 loads the plan (IPlan), 006's Einlesen_FromIppDmsPlan
''' turns it into features and operations, which are then shown like those of an inspection file.
''' </summary>
Partial Public Class MainViewModel

    Private _Command_ImportIppDms As RelayCommand(Of Object)
    Public ReadOnly Property Command_ImportIppDms As ICommand
        Get
            If _Command_ImportIppDms Is Nothing Then
                _Command_ImportIppDms = New RelayCommand(Of Object)(Sub(p)
                                                                        ' Both the filter and the title come from Localize.
                                                                        Dim dialog As New Microsoft.Win32.OpenFileDialog With {.Filter = Localize.Dialog.XmlFileFilter, .Title = Localize.Dialog.XmlFileTitle}
                                                                        If dialog.ShowDialog() <> True Then Return

                                                                        Dim fileName As String = dialog.FileName
                                                                        ' The feature container is created on the calling
                                                                        ' thread with the current settings and Localize,
                                                                        ' then filled on the worker.
                                                                        Dim features As New ClsCSVFeatures(CSVSettings, Localize)

                                                                        RunInBackground(Sub(worker, e)
                                                                                            ' The plan is loaded on the worker and attached to
                                                                                            ' the container before Einlesen_FromIppDmsPlan runs,
                                                                                            ' so the conversion can read it from
                                                                                            ' features.IppDmsPlan.
                                                                                            features.IppDmsPlan = IPlan.LoadFromFile(fileName)
                                                                                            ' Only the worker is passed here, not the event
                                                                                            ' arguments as in the CSV import.
                                                                                            If features.Einlesen_FromIppDmsPlan(fileName, features, CSVSettings, ENUM_OPERATION.IMPORT_IPPDMS, worker) Then
                                                                                                ' The execution order of a plan is built for an IPP-DMS import Operation.
                                                                                                features.Operation = ENUM_OPERATION.IMPORT_IPPDMS
                                                                                                ' The execution-ordered lists are built only after
                                                                                                ' Operation is set, so they are ordered for the I++
                                                                                                ' DMS import. ShowFeatures then shows them.
                                                                                                features.Create_TheExecutionOrderedLists(worker, e)
                                                                                                ' Within this delegate, only this line sets
                                                                                                ' e.Result. The completion's test for Nothing
                                                                                                ' therefore amounts to a test for success.
                                                                                                e.Result = True
                                                                                            End If
                                                                                        End Sub,
                                                                                        Sub(r) If r.Result IsNot Nothing Then ShowFeatures(features))
                                                                    End Sub,
                                                                    Function() CSVSettings IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ImportIppDms
        End Get
    End Property

End Class
