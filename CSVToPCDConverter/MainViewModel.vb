Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports AvalonDock.Presentation.AvalonDock.ViewModel
Imports AvalonDock.Presentation.Interfaces
Imports AvalonDock.Presentation.RelayCommand
Imports AvalonDock.Presentation.ViewModel
Imports Common.BasisKlassen
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.PCDConnect
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CSVConverter.Common
Imports CSVConverter.DataAccessFromXMLFile
Imports CSVConverter.Viewmodel

''' <summary>
''' The converter's main view model. At start it opens the trace log, reads the datagrid, debug and
''' converter settings, builds the localization of the settings' language, the docking layout and the
''' tool panes, and connects to PC-DMIS. The menu's jobs are in the other pieces, one per menu area:
''' MainViewModel.Settings/.Import/.Write/.PartProgram/.Export*.vb.
''' </summary>
Partial Public Class MainViewModel
    Inherits ObservableObject
    Implements ILayoutViewModelParent

    Private Const ConstClassName As String = NameOf(MainViewModel)

    ''' <summary>
    ''' The trace listener that LogfileCSVImportWriter adds to Trace.Listeners.
    ''' </summary>
    Private _TraceListener As TextWriterTraceListener

    Public Sub New()
        Dim mName As String = $"{ConstClassName} - Sub New()"

        Try
            ' The trace log first, so that everything after it is logged.
            LogfileWriter = New LogfileCSVImportWriter(_TraceListener)

            DatagridSettings = New DatagridSettingsReader().GetSettings()
            DebugSettings = New DebugSettingsReader().GetSettings()

            ' The converter settings (MainViewModel.Settings.vb) give the language.
            ReadConverterSettings()

            ' Replaces the "AppLocalize" resource of App.xaml.
            Localize = New Localize(Language)

            AvalonDockLayout = New AvalonDockLayoutViewModel(Me)

            DatagridSettingsPane = New DatagridSettingsView(DatagridSettings)
            DebugSettingsPane = New DebugSettingsPresenter(DebugSettings, LogfileWriter, False, False)
            Tools.Add(DatagridSettingsPane)
            Tools.Add(DebugSettingsPane)

            ConnectToPCDMIS()

        Catch ex As Exception
            MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the converter settings and sets Language from them; in MainViewModel.Settings.vb.
    ''' </summary>
    Partial Private Sub ReadConverterSettings()
    End Sub

    ''' <summary>
    ''' Stores the chosen language in the converter settings and saves them; in MainViewModel.Settings.vb.
    ''' </summary>
    Partial Private Sub SaveLanguageInSettings()
    End Sub

#Region "Objects of the program"

    Public Property LogfileWriter As LogfileCSVImportWriter

    Public Property DatagridSettings As DatagridSettings

    Public Property DebugSettings As DebugSettings

    Public Property AvalonDockLayout As AvalonDockLayoutViewModel

    Public Property DatagridSettingsPane As DatagridSettingsView

    Public Property DebugSettingsPane As DebugSettingsPresenter

    Public ReadOnly Property Tools As New ObservableCollection(Of ToolViewModel)

    ''' <summary>
    ''' The language code of the texts: "de", "gb" or "cs" (004 Localize).
    ''' </summary>
    Public Property Language As String = "gb"

    Private _Localize As Localize
    Public Property Localize As Localize
        Get
            Return _Localize
        End Get
        Set(value As Localize)
            SetProperty(_Localize, value)
            OnPropertyChanged(NameOf(WritePCDCommandsText))
        End Set
    End Property

    ''' <summary>
    ''' The text of the write item (004 ToolBar_Main, which no Localize section exposes).
    ''' </summary>
    Public ReadOnly Property WritePCDCommandsText As String
        Get
            If Localize Is Nothing OrElse Localize.StringRes Is Nothing Then Return String.Empty
            Return Localize.StringRes.Read_ResX(Language, "Button_WritePCDCommands.ToolTipText")
        End Get
    End Property

    ''' <summary>
    ''' The running PC-DMIS (014 PCDConnect), Nothing while not connected.
    ''' </summary>
    Public Property PcdApp As PCDLRN.Application

    Private _IsPCDConnected As Boolean
    Public Property IsPCDConnected As Boolean
        Get
            Return _IsPCDConnected
        End Get
        Set(value As Boolean)
            SetProperty(_IsPCDConnected, value)
        End Set
    End Property

    Private _StatusText As String = String.Empty
    Public Property StatusText As String
        Get
            Return _StatusText
        End Get
        Set(value As String)
            SetProperty(_StatusText, value)
        End Set
    End Property

    Private _Features As IEnumerable
    ''' <summary>
    ''' The features and operations of the opened inspection file, as shown in the grid.
    ''' </summary>
    Public Property Features As IEnumerable
        Get
            Return _Features
        End Get
        Set(value As IEnumerable)
            SetProperty(_Features, value)
        End Set
    End Property

    Private _PartProgramView As Object
    ''' <summary>
    ''' The part program's command tree (009), shown beside the features.
    ''' </summary>
    Public Property PartProgramView As Object
        Get
            Return _PartProgramView
        End Get
        Set(value As Object)
            SetProperty(_PartProgramView, value)
        End Set
    End Property

#End Region

#Region "ILayoutViewModelParent"

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean Implements ILayoutViewModelParent.IsBusy
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            SetProperty(_IsBusy, value)
        End Set
    End Property

    ''' <summary>
    ''' The converter's settings folder, which also holds the layout file.
    ''' </summary>
    Public ReadOnly Property DirAppData As String Implements ILayoutViewModelParent.DirAppData
        Get
            Return Path.GetDirectoryName(DatagridSettings.GetFilename())
        End Get
    End Property

#End Region

#Region "PC-DMIS"

    Public Sub ConnectToPCDMIS()
        Dim connected As Boolean
        Dim visible As Boolean
        Dim msg As String = String.Empty

        PcdApp = PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors(connected, visible, msg)
        IsPCDConnected = connected
        StatusText = msg

        ' 006 looks the connection up as the resource "AppPcd".
        If connected Then Application.Current.Resources("AppPcd") = PcdApp

        Trace.WriteLine($"{ConstClassName} - {NameOf(ConnectToPCDMIS)}: connected={connected} visible={visible} {msg}")
    End Sub

#End Region

#Region "Commands"

    Private _Command_Exit As RelayCommand(Of Object)
    Public ReadOnly Property Command_Exit As ICommand
        Get
            If _Command_Exit Is Nothing Then
                _Command_Exit = New RelayCommand(Of Object)(Sub(p) Application.Current.MainWindow.Close())
            End If
            Return _Command_Exit
        End Get
    End Property

    Private _Command_OpenLogfile As RelayCommand(Of Object)
    Public ReadOnly Property Command_OpenLogfile As ICommand
        Get
            If _Command_OpenLogfile Is Nothing Then
                _Command_OpenLogfile = New RelayCommand(Of Object)(Sub(p) LogfileWriter.OpenLogfile())
            End If
            Return _Command_OpenLogfile
        End Get
    End Property

    Private _Command_SetLanguage As RelayCommand(Of String)
    ''' <summary>
    ''' Parameter: the language code ("de", "gb", "cs"); the texts are rebuilt in that language.
    ''' </summary>
    Public ReadOnly Property Command_SetLanguage As ICommand
        Get
            If _Command_SetLanguage Is Nothing Then
                _Command_SetLanguage = New RelayCommand(Of String)(Sub(lang)
                                                                       Language = lang
                                                                       Localize = New Localize(lang)
                                                                       SaveLanguageInSettings()
                                                                   End Sub)
            End If
            Return _Command_SetLanguage
        End Get
    End Property

#End Region

#Region "Background work"

    ''' <summary>
    ''' Runs a job of a part that takes a BackgroundWorker and DoWorkEventArgs; the worker's
    ''' ClsStatusBarInfo reports go to the status bar, and done runs on the UI thread afterwards.
    ''' </summary>
    Private Sub RunInBackground(work As Action(Of BackgroundWorker, DoWorkEventArgs), done As Action(Of RunWorkerCompletedEventArgs))
        Dim worker As New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}

        AddHandler worker.DoWork, Sub(s, e) work(worker, e)
        AddHandler worker.ProgressChanged, Sub(s, e)
                                               Dim info = TryCast(e.UserState, ClsStatusBarInfo)
                                               If info IsNot Nothing Then StatusText = $"{info.Message} {info.Value}/{info.PGBMaximum}"
                                           End Sub
        AddHandler worker.RunWorkerCompleted, Sub(s, e)
                                                  IsBusy = False
                                                  If e.Error IsNot Nothing Then
                                                      MessageBox.Show(e.Error.Message, ConstClassName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                  ElseIf done IsNot Nothing Then
                                                      done(e)
                                                  End If
                                              End Sub
        IsBusy = True
        worker.RunWorkerAsync()
    End Sub

#End Region

    ''' <summary>
    ''' At the end of the program: closes the trace log.
    ''' </summary>
    Public Sub Shutdown()
        LogfileWriter?.CloseOpenFileStream()
    End Sub

End Class
