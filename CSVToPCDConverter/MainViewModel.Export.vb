Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile

''' <summary>
''' 006's exports: the marked features and operations to an IP file and to CoreView
''' (ClsCSVFeature/CSV_OPR.ExportToIP/ExportToCoreView), and an IP file to CSV (EMSIPlan).
''' </summary>
Partial Public Class MainViewModel

    ''' <summary>
    ''' The marked features and operations of the opened file, in execution order.
    ''' </summary>
    Private Function MarkedFeatures() As List(Of ICSVFeature)
        Return AllCSVFeatures.AllCSVFeaturesAndOperationsInExecutionOrder.Where(Function(f) f.IsMarkedForWriteIt).ToList()
    End Function

    ''' <summary>
    ''' Asks for the file and writes each marked feature or operation into it.
    ''' </summary>
    Private Sub ExportMarkedFeatures(title As String, filter As String, writeOperation As Func(Of CSV_OPR, StreamWriter, Boolean), writeFeature As Func(Of ClsCSVFeature, StreamWriter, Boolean))
        ' Only a True result, meaning the user confirmed a file name, goes on. Otherwise the
        ' method returns before any file is created or overwritten.
        Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = title, .Filter = filter}
        If dialog.ShowDialog() <> True Then Return

        ' The writer creates or overwrites the chosen file. The Finally block closes it even when
        ' a write callback throws, so entries written up to that point are flushed and the file is
        ' released.
        Dim sw As New StreamWriter(dialog.FileName)
        Try
            ' MarkedFeatures takes its snapshot once, before the loop. Entries are therefore
            ' written in execution order, and marking changes made during the export do not affect
            ' it.
            For Each f As ICSVFeature In MarkedFeatures()
                ' CSV_OPR entries go to writeOperation. Every other marked entry is unwrapped by
                ' GetCSVFeature and goes to writeFeature. The Boolean that either callback returns
                ' is not looked at, so the loop always goes on to the next entry.
                Dim opr = TryCast(f, CSV_OPR)
                If opr IsNot Nothing Then
                    writeOperation(opr, sw)
                Else
                    writeFeature(f.GetCSVFeature(), sw)
                End If
            Next
        Finally
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The command is created on the first read of the property and then cached, so every binding
    ''' shares one instance and one CanExecute.
    ''' </summary>
    Private _Command_ExportToIP As RelayCommand(Of Object)
    Public ReadOnly Property Command_ExportToIP As ICommand
        Get
            If _Command_ExportToIP Is Nothing Then
                _Command_ExportToIP = New RelayCommand(Of Object)(Sub(p)
                                                                      ' One Class_IPExport_Defaults is made per run. Both
                                                                      ' closures capture it, so every feature and
                                                                      ' operation of that file is written with the same
                                                                      ' defaults object.
                                                                      Dim defaults As New Class_IPExport_Defaults()
                                                                      ' The filter offers .txt and .ip files as IP files,
                                                                      ' plus any file. The export can run only while a
                                                                      ' file is open (AllCSVFeatures set) and no
                                                                      ' background work is running.
                                                                      ExportMarkedFeatures(Localize.MenuItems.ExportToIP_Header, "IP|*.txt;*.ip|*.*|*.*",
                                                                                           Function(opr, sw) opr.ExportToIP(sw, defaults),
                                                                                           Function(feature, sw) feature.ExportToIP(sw, defaults))
                                                                  End Sub,
                                                                  Function() AllCSVFeatures IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ExportToIP
        End Get
    End Property

    Private _Command_ExportToCoreView As RelayCommand(Of Object)
    Public ReadOnly Property Command_ExportToCoreView As ICommand
        Get
            If _Command_ExportToCoreView Is Nothing Then
                _Command_ExportToCoreView = New RelayCommand(Of Object)(Sub(p)
                                                                            ' This command has no defaults object, and its
                                                                            ' filter accepts any file name. Otherwise it follows
                                                                            ' the same path as the IP export, through
                                                                            ' ExportMarkedFeatures.
                                                                            ExportMarkedFeatures(Localize.MenuItems.ExportToCoreView_Header, "*.*|*.*",
                                                                                                 Function(opr, sw) opr.ExportToCoreView(sw),
                                                                                                 Function(feature, sw) feature.ExportToCoreView(sw))
                                                                        End Sub,
                                                                        Function() AllCSVFeatures IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ExportToCoreView
        End Get
    End Property

    Private _Command_ExportToCSV As RelayCommand(Of Object)
    ''' <summary>
    ''' Reads an IP file into 006's plan model (EMSIPlan) and writes it as CSV to the file the user names.
    ''' </summary>
    Public ReadOnly Property Command_ExportToCSV As ICommand
        Get
            If _Command_ExportToCSV Is Nothing Then
                _Command_ExportToCSV = New RelayCommand(Of Object)(Sub(p)
                                                                       ' Unlike the other exports, this command needs no
                                                                       ' opened inspection file. Its CanExecute only checks
                                                                       ' IsBusy, because the plan is read from the file
                                                                       ' chosen here.
                                                                       Dim openDialog As New Microsoft.Win32.OpenFileDialog With {.Filter = "IP|*.txt;*.ip|*.*|*.*"}
                                                                       If openDialog.ShowDialog() <> True Then Return
                                                                       Dim plan As EMSIPlan = EMSIPlan.IPDeserializefromFile(openDialog.FileName)
                                                                       ' When the IP file cannot be turned into a plan, the
                                                                       ' command stops before the save dialog is shown, so
                                                                       ' no CSV file is created.
                                                                       If plan Is Nothing Then Return

                                                                       ' DefaultExt appends .csv when the user types a name
                                                                       ' without an extension.
                                                                       Dim saveDialog As New Microsoft.Win32.SaveFileDialog With {.Title = Localize.MenuItems.ExportToCSVFile_Header, .Filter = "CSV|*.csv", .DefaultExt = ".csv"}
                                                                       If saveDialog.ShowDialog() <> True Then Return
                                                                       Dim sw As New StreamWriter(saveDialog.FileName)
                                                                       ' The plan is written with a new
                                                                       ' oAllDefaults_TELRILIN and EnumFileType.CSV, so the
                                                                       ' same serializer writes CSV instead of IP.
                                                                       EMSIPlan.IPSerializeToFile(sw, plan, New oAllDefaults_TELRILIN(), EMSIPlan.EnumFileType.CSV)
                                                                   End Sub,
                                                                   Function() Not IsBusy)
            End If
            Return _Command_ExportToCSV
        End Get
    End Property

End Class
