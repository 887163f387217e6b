Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.BasisKlassen
Imports Common.PCDCommandsMVVM
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper

''' <summary>
''' The active part program as 009's command tree (its toolkit nodes convert their inner commands);
''' built on a worker, multi-threaded as the Application resources IsMultiThreadingEnabled and
''' NumberOfThreads say.
''' </summary>
Partial Public Class MainViewModel

    ''' <summary>
    ''' The command is created on the first read of this property and then reused, so every binding
    ''' gets the same instance.
    ''' </summary>
    Private _Command_ReadPartProgram As RelayCommand(Of Object)
    Public ReadOnly Property Command_ReadPartProgram As ICommand
        Get
            If _Command_ReadPartProgram Is Nothing Then
                _Command_ReadPartProgram = New RelayCommand(Of Object)(Sub(p)
                                                                           ' The Commands collection is fetched here on the UI
                                                                           ' thread and captured by the worker lambda. The tree
                                                                           ' is built off the UI thread, and the command stays
                                                                           ' disabled meanwhile because RunInBackground sets
                                                                           ' IsBusy.
                                                                           Dim cmds As PCDLRN.Commands = PcdApp.ActivePartProgram.Commands
                                                                           RunInBackground(Sub(worker, e)
                                                                                               ' Because the worker is carried here, the tree's
                                                                                               ' reports reach RunInBackground's ProgressChanged
                                                                                               ' handler, which shows Message and Value/PGBMaximum
                                                                                               ' in StatusText.
                                                                                               Dim statusBarInfo As New ClsStatusBarInfo With {.AsyncWorker = worker, .Message = Localize.MenuItems.ReadPP_Header}
                                                                                               ' The finished view model travels through e.Result
                                                                                               ' to the completion callback. That callback runs on
                                                                                               ' the UI thread and wraps it in a new view. If
                                                                                               ' building fails, RunInBackground shows the error,
                                                                                               ' and PartProgramView keeps its previous tree.
                                                                                               e.Result = New ViewModel_PCDCommands(New ClsCommandsWrapper(cmds), statusBarInfo, worker, e)
                                                                                           End Sub,
                                                                                           Sub(r) PartProgramView = New UserControl_PCDCommands With {.DataContext = r.Result})
                                                                       End Sub,
                                                                       Function() IsPCDConnected AndAlso PcdApp.ActivePartProgram IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_ReadPartProgram
        End Get
    End Property

End Class
