' Exposes commands that capture and restore an AvalonDock layout as XML text, keeping it in a file
' the user picks, in a fixed config file under the parent's application-data folder, or in an
' in-memory field. The docking manager is never serialized here. The layout text is fetched by
' sending GetXmlLayoutStringMessage and applied by sending LayoutLoadMessage through the default
' WeakReferenceMessenger, so a registered recipient does the actual work. The parent supplies the
' data folder and a shared IsBusy flag, which the dialog and in-memory commands raise while
' running and test in their CanExecute. File loads read the text on a background task, then queue
' the load message on the UI dispatcher.
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports AvalonDock.Presentation.Interfaces
Imports AvalonDock.Presentation.Messages
Imports AvalonDock.Presentation.RelayCommand
Imports CommunityToolkit.Mvvm.Messaging
Imports ICSharpCode.AvalonEdit.Utils
Imports Microsoft.Win32
Imports Xceed.Wpf.AvalonDock

Imports Keys = AvalonDock.Presentation.Common.Constants.Keys

Public Class AvalonDockLayoutViewModel
    Inherits Object

#Region "Declarations"
    ''' <summary>
    ''' Used as the prefix of message box titles and trace lines, giving for example
    ''' "AvalonDockLayoutViewModel - Command_ResetLayout".
    ''' </summary>
    Private Const ConstClassName As String = NameOf(AvalonDockLayoutViewModel)

    ''' <summary>
    ''' Fixed name of the auto-saved layout file. SaveLayoutCommand, LoadLayoutCommand and
    ''' Command_OpenLayoutFile all combine it with the parent's DirAppData, so with DirAppData "X"
    ''' they all point at "X\AvalonDockLayout.config".
    ''' </summary>
    Public ReadOnly Property ConstLayoutFileName As String = "AvalonDockLayout.config"

    ''' <summary>
    ''' Holds the layout XML captured by Command_SaveWorkspaceLayoutToString and replayed by
    ''' Command_LoadWorkspaceLayoutFromString. It starts as Nothing, which keeps the load command
    ''' disabled until a snapshot exists.
    ''' </summary>
    Private current_layout As String

    ''' <summary>
    ''' Supplies DirAppData and the IsBusy flag that the commands share. Only the public constructor
    ''' assigns it, so an instance built through the protected constructor holds Nothing here.
    ''' </summary>
    Private ReadOnly mParent As ILayoutViewModelParent = Nothing

    ''' <summary>
    ''' Assigned by the CanExecute function of Command_OpenLayoutFile and read by its Execute
    ''' action, so Execute opens whichever file that check last resolved.
    ''' </summary>
    Private FILayoutFile As FileInfo = Nothing

#End Region ' Declarations

#Region "Constructors"

    ''' <summary>
    '''  Class constructor
    ''' </summary>
    Public Sub New(ByVal parent As ILayoutViewModelParent)
        MyBase.New()
        mParent = parent
    End Sub

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

#End Region ' Constructors

#Region "Commands"

    ''' <summary>
    ''' Backing field for a lazily created command. Each command property below follows the same
    ''' pattern: it builds its RelayCommand on the first Get and returns that cached instance
    ''' afterwards, so every binding shares one object.
    ''' </summary>
    Private _Command_ResetLayout As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a KeyBinding command that will reset the current
    ''' workspace layout to an initial/default (usually empty?)
    ''' layout.
    ''' </summary>
    Public ReadOnly Property Command_ResetLayout As ICommand
        Get
            If _Command_ResetLayout Is Nothing Then
                ' Execute raises IsBusy for its duration, and the Finally lowers it again even
                ' when the body throws. Any exception is shown as a warning box titled with mName
                ' instead of propagating.
                _Command_ResetLayout = New RelayCommand(Of Object)(Sub(p)
                                                                       Dim mName As String = $"{ConstClassName} - {NameOf(Command_ResetLayout)}"

                                                                       Try
                                                                           mParent.IsBusy = True

                                                                           If Debugger.IsAttached Then Debugger.Break()
                                                                       Catch ex As Exception
                                                                           MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                                                       Finally
                                                                           mParent.IsBusy = False
                                                                       End Try
                                                                   End Sub,
                                                                 Function()
                                                                     ' CanExecute is false while the parent reports busy,
                                                                     ' which keeps this command from starting while
                                                                     ' another layout operation holds the flag.
                                                                     If mParent.IsBusy = True Then Return False

                                                                     Return True
                                                                 End Function)
            End If

            Return _Command_ResetLayout
        End Get
    End Property

    Private _Command_SaveAsWorkspaceLayoutToFile As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a KeyBinding command that will commit the current
    ''' workspace layout to a file as an XML object (String).
    ''' </summary>
    Public ReadOnly Property Command_SaveAsWorkspaceLayoutToFile As ICommand
        Get
            If _Command_SaveAsWorkspaceLayoutToFile Is Nothing Then
                _Command_SaveAsWorkspaceLayoutToFile = New RelayCommand(Of Object)(Sub(p)
                                                                                       Dim mName As String = $"{ConstClassName} - {NameOf(Command_SaveAsWorkspaceLayoutToFile)}"

                                                                                       Try
                                                                                           mParent.IsBusy = True

                                                                                           ' The dialog is shown modally, so Execute does not
                                                                                           ' continue past ShowDialog until the user closes it.
                                                                                           Dim dialog As New SaveFileDialog()

                                                                                           ' This local DI shadows the class field of the same
                                                                                           ' name. Constructing a DirectoryInfo from a null or
                                                                                           ' empty DirAppData throws, which lands in the Catch
                                                                                           ' below and appears as a warning. An existing folder
                                                                                           ' becomes the dialog's start location; otherwise the
                                                                                           ' dialog chooses its own.
                                                                                           Dim DI As New DirectoryInfo(mParent.DirAppData)

                                                                                           If (DI IsNot Nothing) AndAlso (DI.Exists = True) Then
                                                                                               dialog.InitialDirectory = DI.FullName
                                                                                           End If

                                                                                           dialog.Title = "Save Layout"
                                                                                           dialog.AddExtension = True
                                                                                           dialog.CheckPathExists = True
                                                                                           dialog.DefaultExt = "*.config"
                                                                                           dialog.Filter = "Layout files|*.config|All Files|*.*"

                                                                                           Dim showDialog = dialog.ShowDialog()

                                                                                           ' ShowDialog returns a nullable Boolean.
                                                                                           ' GetValueOrDefault maps both Nothing and False
                                                                                           ' (cancel) to False, so only an OK click goes on to
                                                                                           ' save.
                                                                                           If showDialog.GetValueOrDefault() Then
                                                                                               Dim filename As String = dialog.FileName

                                                                                               Dim xmlLayoutData As String = String.Empty

                                                                                               Dim msgLayout = New GetXmlLayoutStringMessage(xmlLayoutData)

                                                                                               ' The message is created from an empty string, and
                                                                                               ' Send delivers it synchronously to every registered
                                                                                               ' recipient. LayoutXmlString is therefore read on
                                                                                               ' the next line only after those recipients have
                                                                                               ' handled the message.
                                                                                               WeakReferenceMessenger.Default.Send(msgLayout)

                                                                                               ' A null LayoutXmlString writes nothing. Any other
                                                                                               ' value, an empty string included, replaces the
                                                                                               ' whole content of the chosen file.
                                                                                               SaveDockingManagerLayout(msgLayout.LayoutXmlString, filename)

                                                                                               If Debugger.IsAttached Then Debugger.Break()
                                                                                           End If

                                                                                           dialog = Nothing

                                                                                       Catch ex As Exception
                                                                                           MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                                                                       Finally
                                                                                           mParent.IsBusy = False
                                                                                       End Try
                                                                                   End Sub,
                                                                                 Function()
                                                                                     If mParent.IsBusy = True Then Return False

                                                                                     Return True
                                                                                 End Function)
            End If

            Return _Command_SaveAsWorkspaceLayoutToFile
        End Get
    End Property

    Private _Command_OpenWorkspaceLayoutFromFile As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a KeyBinding command that will select/open a file from which a worspace
    ''' layout is loaded as an XML object (String).
    ''' </summary>
    Public ReadOnly Property Command_OpenWorkspaceLayoutFromFile As ICommand
        Get
            If _Command_OpenWorkspaceLayoutFromFile Is Nothing Then
                _Command_OpenWorkspaceLayoutFromFile = New RelayCommand(Of Object)(Sub(p)
                                                                                       Dim mName As String = $"{ConstClassName} - {NameOf(Command_OpenWorkspaceLayoutFromFile)}"
                                                                                       ' Stays False when the dialog is cancelled or when
                                                                                       ' setup throws, and in those cases the Finally
                                                                                       ' clears IsBusy here.
                                                                                       Dim loadStarted As Boolean = False

                                                                                       Try
                                                                                           mParent.IsBusy = True

                                                                                           Dim dialog As New OpenFileDialog()

                                                                                           Dim DI As New DirectoryInfo(mParent.DirAppData)

                                                                                           If (DI IsNot Nothing) AndAlso (DI.Exists = True) Then
                                                                                               dialog.InitialDirectory = DI.FullName
                                                                                           End If

                                                                                           ' CheckFileExists makes the dialog itself reject
                                                                                           ' names of missing files before it returns OK,
                                                                                           ' unlike the save dialog above.
                                                                                           dialog.CheckFileExists = True
                                                                                           dialog.CheckPathExists = True
                                                                                           dialog.DefaultExt = "*.config"
                                                                                           dialog.Filter = "Layout files|*.config|All Files|*.*"
                                                                                           dialog.Title = "Load Layout file"
                                                                                           ' FilterIndex is one-based, so 1 preselects the
                                                                                           ' "Layout files" entry.
                                                                                           dialog.FilterIndex = 1

                                                                                           ' With DereferenceLinks set, picking a shortcut
                                                                                           ' returns the path of its target rather than the
                                                                                           ' shortcut file itself.
                                                                                           dialog.DereferenceLinks = True
                                                                                           dialog.RestoreDirectory = False
                                                                                           dialog.ShowReadOnly = False
                                                                                           dialog.ValidateNames = True

                                                                                           Dim showDialog = dialog.ShowDialog()

                                                                                           If showDialog.GetValueOrDefault() Then
                                                                                               Dim filename As String = dialog.FileName

                                                                                               ' LoadDockingManagerLayout returns at once, and
                                                                                               ' its continuation clears IsBusy once the read ends,
                                                                                               ' so the Finally below leaves IsBusy set.
                                                                                               LoadDockingManagerLayout(filename)
                                                                                               loadStarted = True
                                                                                           End If

                                                                                           dialog = Nothing

                                                                                       Catch ex As Exception
                                                                                           MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                                                                       Finally
                                                                                           If Not loadStarted Then mParent.IsBusy = False
                                                                                       End Try
                                                                                   End Sub,
                                                                                 Function()
                                                                                     If mParent.IsBusy = True Then Return False

                                                                                     Return True
                                                                                 End Function)
            End If

            Return _Command_OpenWorkspaceLayoutFromFile
        End Get
    End Property

    Private _Command_SaveWorkspaceLayoutToString As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a KeyBinding command that will commit the current workspace
    ''' layout (String) to a XmlLayoutString memory object.
    ''' </summary>
    Public ReadOnly Property Command_SaveWorkspaceLayoutToString As ICommand
        Get
            If _Command_SaveWorkspaceLayoutToString Is Nothing Then
                _Command_SaveWorkspaceLayoutToString = New RelayCommand(Of Object)(Sub(p)
                                                                                       ' Unlike the file commands, this body does not show
                                                                                       ' errors; it rethrows them to whoever executed the
                                                                                       ' command, after the Finally has cleared IsBusy.
                                                                                       Try
                                                                                           mParent.IsBusy = True

                                                                                           ' DockingManager layout is in format xml
                                                                                           Dim xmlLayoutData As String = String.Empty

                                                                                           Dim msgLayout = New GetXmlLayoutStringMessage(xmlLayoutData)

                                                                                           ' Send is synchronous, so the recipients have
                                                                                           ' already filled LayoutXmlString when the next line
                                                                                           ' copies it.
                                                                                           WeakReferenceMessenger.Default.Send(msgLayout)

                                                                                           ' Overwrites any earlier snapshot. Once this value
                                                                                           ' is non-empty,
                                                                                           ' Command_LoadWorkspaceLayoutFromString becomes
                                                                                           ' executable.
                                                                                           current_layout = msgLayout.LayoutXmlString

                                                                                       Catch ex As Exception
                                                                                           Throw ex
                                                                                       Finally
                                                                                           mParent.IsBusy = False
                                                                                       End Try
                                                                                   End Sub,
                                                                                 Function()
                                                                                     If mParent.IsBusy = True Then Return False

                                                                                     Return True
                                                                                 End Function)
            End If

            Return _Command_SaveWorkspaceLayoutToString
        End Get
    End Property

    Private _Command_LoadWorkspaceLayoutFromString As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a KeyBinding command that will restore the current layout to
    ''' the last layout (=state) set as an AvalonDock layout (=XML string).
    ''' </summary>
    Public ReadOnly Property Command_LoadWorkspaceLayoutFromString As RelayCommand(Of Object)
        Get
            If _Command_LoadWorkspaceLayoutFromString Is Nothing Then
                _Command_LoadWorkspaceLayoutFromString = New RelayCommand(Of Object)(Sub(p)
                                                                                         Try
                                                                                             mParent.IsBusy = True

                                                                                             ' Sends the stored snapshot with an empty file name,
                                                                                             ' whereas SendLayoutLoadMessage passes the path the
                                                                                             ' text was read from.
                                                                                             Dim msgLayout = New LayoutLoadMessage(current_layout, String.Empty)

                                                                                             ' Recipients handle the message before Send returns,
                                                                                             ' so IsBusy stays set while they apply the snapshot
                                                                                             ' and is cleared only afterwards.
                                                                                             WeakReferenceMessenger.Default.Send(msgLayout)

                                                                                             If Debugger.IsAttached Then Debugger.Break()

                                                                                         Catch ex As Exception
                                                                                             Throw ex
                                                                                         Finally
                                                                                             mParent.IsBusy = False
                                                                                         End Try
                                                                                     End Sub,
                                                                                Function()
                                                                                    ' Checked before IsBusy. With no snapshot stored,
                                                                                    ' for example before
                                                                                    ' Command_SaveWorkspaceLayoutToString has ever run,
                                                                                    ' the command stays disabled whatever the flag says.
                                                                                    If String.IsNullOrEmpty(current_layout) = True Then Return False

                                                                                    If mParent.IsBusy = True Then Return False

                                                                                    Return True
                                                                                End Function)
            End If

            Return _Command_LoadWorkspaceLayoutFromString
        End Get
    End Property

    Private _SaveLayoutCommand As RelayCommand(Of Object) = Nothing
    Public ReadOnly Property SaveLayoutCommand As ICommand
        Get
            If _SaveLayoutCommand Is Nothing Then
                ' The parameter is the serialized layout itself. TryCast turns a non-string
                ' argument into Nothing, so both that case and a Nothing argument skip the write.
                _SaveLayoutCommand = New RelayCommand(Of Object)(Sub(_xmlLayoutString)
                                                                     Dim xmlLayoutString As String = TryCast(_xmlLayoutString, String)

                                                                     If Object.Equals(xmlLayoutString, Nothing) = False Then
                                                                         ' Always targets the fixed file under DirAppData and
                                                                         ' overwrites the previous auto-saved layout. This
                                                                         ' command neither touches IsBusy nor supplies a
                                                                         ' CanExecute function.
                                                                         Dim layoutFileName As String = Path.Combine(mParent.DirAppData, ConstLayoutFileName)

                                                                         SaveDockingManagerLayout(xmlLayoutString, layoutFileName)
                                                                     End If
                                                                 End Sub)
            End If

            Return _SaveLayoutCommand
        End Get
    End Property

    Private _LoadLayoutCommand As RelayCommand(Of Object) = Nothing
    Public ReadOnly Property LoadLayoutCommand As ICommand
        Get
            If _LoadLayoutCommand Is Nothing Then
                ' The parameter is only type-checked as a DockingManager, and anything else
                ' returns at once. The loaded text reaches the dock through LayoutLoadMessage, not
                ' through this object.
                _LoadLayoutCommand = New RelayCommand(Of Object)(Sub(_docManager)
                                                                     Dim mName As String = $"{ConstClassName} - {NameOf(LoadLayoutCommand)}"
                                                                     ' wasBusy records the flag on entry, so the Finally
                                                                     ' never clears a flag that another operation had
                                                                     ' already set. Example: entered with IsBusy False
                                                                     ' and no layout file, the early Return still runs
                                                                     ' the Finally, which sets IsBusy False; entered with
                                                                     ' IsBusy True, the Finally leaves it alone.
                                                                     Dim wasBusy As Boolean = mParent.IsBusy
                                                                     Dim loadStarted As Boolean = False

                                                                     Try
                                                                         Trace.WriteLine(mName)

                                                                         Dim dockingManager As DockingManager = TryCast(_docManager, DockingManager)

                                                                         If dockingManager Is Nothing Then Return

                                                                         Dim layoutFileName As String = Path.Combine(mParent.DirAppData, ConstLayoutFileName)

                                                                         ' Existence is checked only once, here. If the file
                                                                         ' disappears before the background read opens it,
                                                                         ' the read task's own handler shows the error.
                                                                         Dim LayoutFI = New System.IO.FileInfo(layoutFileName)

                                                                         ' A missing file is only traced, not reported to the
                                                                         ' user, and the current layout stays as it is.
                                                                         If LayoutFI.Exists = False Then
                                                                             Trace.WriteLine($"{mName} The layout file - {LayoutFI.FullName} - doesn't exist")
                                                                             Return
                                                                         End If

                                                                         ' LoadDockingManagerLayout returns before its
                                                                         ' background read ends, and its continuation
                                                                         ' clears IsBusy, so the Finally below leaves it.
                                                                         LoadDockingManagerLayout(LayoutFI.FullName)
                                                                         loadStarted = True

                                                                     Catch ex As Exception
                                                                         MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                                                     Finally
                                                                         If Not wasBusy AndAlso Not loadStarted Then mParent.IsBusy = False
                                                                     End Try
                                                                 End Sub)
            End If

            Return _LoadLayoutCommand
        End Get
    End Property

#End Region ' Commands

#Region "Methods"

    Private _Command_OpenLayoutFile As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a (singleton instance) Presentation Model command object which 
    ''' opens the file of the current layout in the context/default application
    ''' of the operating system.
    ''' </summary>
    Public ReadOnly Property Command_OpenLayoutFile As ICommand
        Get
            If _Command_OpenLayoutFile Is Nothing Then
                _Command_OpenLayoutFile = New RelayCommand(Of Object)(Sub(_obj)
                                                                          ' UseShellExecute hands the path to the shell, which
                                                                          ' opens it with the application associated with its
                                                                          ' extension. ErrorDialog asks the shell to show its
                                                                          ' own error dialog when the file cannot be opened.
                                                                          Dim procInfo As New ProcessStartInfo With {.ErrorDialog = True, .FileName = FILayoutFile.FullName, .UseShellExecute = True}

                                                                          Process.Start(procInfo)
                                                                      End Sub,
                                                                      Function()
                                                                          ' Besides testing, this function rebuilds
                                                                          ' FILayoutFile from the current DirAppData every
                                                                          ' time it runs. Exists reflects the file system at
                                                                          ' that moment, so the command is enabled only while
                                                                          ' the auto-saved layout file is present.
                                                                          If Not String.IsNullOrEmpty(ConstLayoutFileName) Then
                                                                              Dim layoutFileName As String = Path.Combine(mParent.DirAppData, ConstLayoutFileName)

                                                                              FILayoutFile = New System.IO.FileInfo(layoutFileName)

                                                                              If FILayoutFile Is Nothing Then Return False

                                                                              If FILayoutFile.Exists = True Then Return True
                                                                          End If

                                                                          Return False
                                                                      End Function)
            End If

            Return _Command_OpenLayoutFile
        End Get
    End Property

    ''' <summary>
    ''' Shared between the two halves of Command_OpenLayoutFolder: its CanExecute assigns this field
    ''' and its Execute opens its FullName. The locals named DI in the dialog commands shadow this
    ''' field and leave it untouched.
    ''' </summary>
    Dim DI As DirectoryInfo = Nothing

    Private _Command_OpenLayoutFolder As RelayCommand(Of Object) = Nothing
    ''' <summary>
    ''' Gets a (singleton instance) Presentation Model command object which 
    ''' opens the folder of the current layout in the context/default application
    ''' of the operating system.
    ''' </summary>
    Public ReadOnly Property Command_OpenLayoutFolder As ICommand
        Get
            If _Command_OpenLayoutFolder Is Nothing Then
                _Command_OpenLayoutFolder = New RelayCommand(Of Object)(Sub(_obj)
                                                                            ' Passing a folder path with shell execution opens
                                                                            ' that folder in the shell's file browser.
                                                                            Dim procInfo As New ProcessStartInfo With {.ErrorDialog = True, .FileName = DI.FullName, .UseShellExecute = True}

                                                                            Process.Start(procInfo)
                                                                        End Sub,
                                                                        Function()
                                                                            ' An empty or null DirAppData disables the command
                                                                            ' before any DirectoryInfo is constructed, since
                                                                            ' that constructor throws on such input.
                                                                            If Not String.IsNullOrEmpty(mParent.DirAppData) Then
                                                                                DI = New DirectoryInfo(mParent.DirAppData)

                                                                                If DI Is Nothing Then Return False

                                                                                If DI.Exists = True Then Return True
                                                                            End If

                                                                            Return False
                                                                        End Function)
            End If

            Return _Command_OpenLayoutFolder
        End Get
    End Property

    ''' <summary>
    ''' Returns right after scheduling the read, without waiting for it. The caller sees IsBusy set;
    ''' the continuation clears it and queues the load message on the UI dispatcher. Errors in the
    ''' background read are therefore never raised to this method's caller.
    ''' </summary>
    Public Sub LoadDockingManagerLayout(_layoutFileName As String)
        Dim mName As String = $"{ConstClassName} - {NameOf(LoadDockingManagerLayout)}"

        ' This Try covers only the synchronous part, which is setting IsBusy and scheduling the
        ' task.
        Try
            Trace.WriteLine(mName)

            ' Set here rather than by the callers, so every path that starts a file load is marked
            ' busy until the continuation's Finally resets it.
            mParent.IsBusy = True

            Dim xmlLayoutString As String = String.Empty

            '   BEGIN Async Version
            Task.Factory.StartNew(Function(stateObj As Object) As String
                                      ' Becomes the task's result. If the file exists but is empty
                                      ' it stays empty, and the continuation still sends an empty
                                      ' layout string.
                                      Dim xmLayoutStr As String = String.Empty

                                      ' mName is the enclosing method's local, captured by both
                                      ' lambdas, so this assignment and the one in the
                                      ' continuation change the same variable. Message titles then
                                      ' name the stage that failed.
                                      mName = $"{ConstClassName} - {"Task.Factory.StartNew(Function(stateObj)...)"}"

                                      Try
                                          Trace.WriteLine(mName)

                                          '''
                                          ''' Note:
                                          ''' - No BOM for encoding scheme used (only 110 bytes vs. 120 bytes length of file on disk)
                                          ''' 
                                          Using fs As New FileStream(_layoutFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                                              ' The FileStream above opens the file read-only and
                                              ' lets others read it but not write to it while it
                                              ' is open. FileReader comes from AvalonEdit, and the
                                              ' Encoding passed here is the fallback used when the
                                              ' stream gives no sign of its own encoding. The
                                              ' reader is disposed before the stream that feeds
                                              ' it.
                                              Using streamReader = FileReader.OpenStream(fs, Text.Encoding.Default) ' Automatically detects the encoding
                                                  xmLayoutStr = streamReader.ReadToEnd()
                                              End Using
                                          End Using
                                      Catch ex As OperationCanceledException
                                          MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                          Throw ex

                                      Catch ex As Exception
                                          '''
                                          ''' Note:
                                          ''' Exceptions don't 'go through' here... ?!?
                                          ''' 
                                          MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)

                                          ' Rethrowing after the warning box leaves the task
                                          ' faulted, and that is how the continuation learns that
                                          ' no layout should be sent.
                                          Throw ex
                                      End Try

                                      Return xmLayoutStr
                                  End Function, Nothing) _
                           .ContinueWith(Sub(ant As Task(Of String))
                                             ' No continuation options are given, so this runs
                                             ' once the read finishes, whether it completed,
                                             ' faulted or was canceled; ant is that finished read
                                             ' task.
                                             mName = $"{ConstClassName} - {".ContinueWith(Sub(ant)...) "}"

                                             Try
                                                 ' BeginInvoke below only queues the action at
                                                 ' Background priority and returns. This Finally
                                                 ' therefore clears IsBusy before the layout message
                                                 ' is actually sent on the UI thread.
                                                 Trace.WriteLine(mName)

                                                 '''
                                                 ''' Updating the UI-Thread here has been tested to be working without problems
                                                 ''' So UI updates do not need to invoke this way, it seems...
                                                 '''
                                                 ' Update UI thread (so that you're not doing it in the fault handler) 
                                                 Application.Current.Dispatcher.BeginInvoke(New Action(Sub()
                                                                                                           ' ant.Result is read only when this action runs on
                                                                                                           ' the UI thread, and only if the read succeeded; a
                                                                                                           ' failed read was already reported by the task.
                                                                                                           If Not ant.IsFaulted AndAlso Not ant.IsCanceled Then SendLayoutLoadMessage(ant.Result, _layoutFileName)
                                                                                                       End Sub), Windows.Threading.DispatcherPriority.Background, New Object() {})
                                             Catch exAggregate As AggregateException
                                                 Throw New Exception("One or more errors have occured during load layout processing.", exAggregate)

                                             Finally
                                                 mParent.IsBusy = False
                                             End Try
                                         End Sub)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes nothing for a null layout. An empty string is not equal to Nothing under
    ''' Object.Equals, so it produces an empty file. File.WriteAllText creates the file or replaces
    ''' its entire content.
    ''' </summary>
    Private Sub SaveDockingManagerLayout(xmlLayout As String, fileName As String)

        If Object.Equals(xmlLayout, Nothing) = False Then
            File.WriteAllText(fileName, xmlLayout)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the XML and the path it came from in a LayoutLoadMessage and sends it synchronously.
    ''' Exceptions thrown by recipients during Send are shown as a warning and not rethrown, so they
    ''' do not escape into the dispatcher action in LoadDockingManagerLayout that calls this.
    ''' </summary>
    Public Sub SendLayoutLoadMessage(_xmlLayoutString As String, _layoutFileName As String)
        Dim mName As String = $"{ConstClassName} - {NameOf(SendLayoutLoadMessage)}"

        Try
            Trace.WriteLine(mName)

            Dim msgLayout = New LayoutLoadMessage(_xmlLayoutString, _layoutFileName)

            WeakReferenceMessenger.Default.Send(msgLayout)

        Catch ex As Exception
            MessageBox.Show(ex.Message, mName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region ' Methods

End Class ' AvalonDock.Presentation.AvalonDock.ViewModel.AvalonDockLayoutViewModel
