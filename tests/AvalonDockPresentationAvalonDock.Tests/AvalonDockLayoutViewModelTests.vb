Imports System.IO
Imports AvalonDock.Presentation.AvalonDock.ViewModel
Imports AvalonDock.Presentation.Interfaces
Imports AvalonDock.Presentation.Messages
Imports CommunityToolkit.Mvvm.Messaging
Imports Xunit

''' <summary>
''' The layout paths of 001 that name no WPF type: the default layout file and the in-memory
''' snapshot exchanged with the view through the messages.
''' </summary>
Public Class AvalonDockLayoutViewModelTests
    Implements ILayoutViewModelParent, IRecipient(Of GetXmlLayoutStringMessage), IRecipient(Of LayoutLoadMessage), IDisposable

    ''' <summary>
    ''' Each test instance gets its own fresh temp directory as DirAppData, so one test's layout
    ''' file never reaches another; Dispose deletes it recursively.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Plays the view's current layout: the GetXmlLayoutStringMessage handler hands it out, and a
    ''' test can swap it to check what the view model kept.
    ''' </summary>
    Private mViewLayout As String = "<LayoutRoot><LayoutPanel Orientation=""Horizontal"" /></LayoutRoot>"
    Private mLoaded As LayoutLoadMessage

    Public Sub New()
        Directory.CreateDirectory(mDir)
        ' Subscribes this instance to both message types it implements IRecipient for;
        ' UnregisterAll in Dispose stops a finished instance from answering later tests' messages.
        WeakReferenceMessenger.Default.RegisterAll(Me)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WeakReferenceMessenger.Default.UnregisterAll(Me)
        Directory.Delete(mDir, True)
    End Sub

    Public Property IsBusy As Boolean Implements ILayoutViewModelParent.IsBusy

    Public ReadOnly Property DirAppData As String Implements ILayoutViewModelParent.DirAppData
        Get
            Return mDir
        End Get
    End Property

    ' The view's part: it hands out its layout and takes a layout to apply.
    Public Sub Receive(message As GetXmlLayoutStringMessage) Implements IRecipient(Of GetXmlLayoutStringMessage).Receive
        message.LayoutXmlString = mViewLayout
    End Sub

    Public Sub Receive(message As LayoutLoadMessage) Implements IRecipient(Of LayoutLoadMessage).Receive
        mLoaded = message
    End Sub

    <Fact>
    Public Sub SaveLayoutCommand_WritesTheDefaultLayoutFileInDirAppData()
        Dim vm As New AvalonDockLayoutViewModel(Me)

        vm.SaveLayoutCommand.Execute(mViewLayout)

        ' The default layout file name the view model is expected to write under DirAppData.
        Dim layoutFile = Path.Combine(mDir, "AvalonDockLayout.config")
        Assert.Equal(mViewLayout, File.ReadAllText(layoutFile))
        Assert.True(vm.Command_OpenLayoutFile.CanExecute(Nothing))
    End Sub

    <Fact>
    Public Sub SaveWorkspaceLayoutToString_KeepsTheViewsLayout_LoadFromStringSendsItBack()
        Dim vm As New AvalonDockLayoutViewModel(Me)
        ' Nothing has been saved to a string yet, so loading from one is refused.
        Assert.False(vm.Command_LoadWorkspaceLayoutFromString.CanExecute(Nothing))

        vm.Command_SaveWorkspaceLayoutToString.Execute(Nothing)
        Dim saved = mViewLayout
        ' The view's layout changes after the save, so the assertion below shows the snapshot was
        ' kept rather than read again.
        mViewLayout = "<LayoutRoot />"
        vm.Command_LoadWorkspaceLayoutFromString.Execute(Nothing)

        Assert.Equal(saved, mLoaded.LayoutXmlString)
        ' A layout loaded from a string carries an empty file name, not Nothing.
        Assert.Equal(String.Empty, mLoaded.LayoutFileName)
        Assert.False(IsBusy)
    End Sub

    <Fact>
    Public Sub Commands_RefuseWhileTheParentIsBusy()
        Dim vm As New AvalonDockLayoutViewModel(Me)
        ' While the parent reports busy, none of the three commands below may run.
        IsBusy = True

        Assert.False(vm.Command_SaveWorkspaceLayoutToString.CanExecute(Nothing))
        Assert.False(vm.Command_SaveAsWorkspaceLayoutToFile.CanExecute(Nothing))
        Assert.False(vm.Command_OpenWorkspaceLayoutFromFile.CanExecute(Nothing))
    End Sub

End Class
