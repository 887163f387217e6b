Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports AvalonDock.Presentation.RelayCommand
Imports Common.PCDWrapper
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.WriteToPCD
Imports Common.WriteToPCD.WriteFeaturesToPP

''' <summary>
''' Writing the marked features and operations into the active part program: 008's
''' ClsWriteFeaturesToPP with 007's IPD defaults. Where the settings ask for an XML file, 008's
''' m_XMLTextWriter is opened on the file the user names and closed after writing.
''' </summary>
Partial Public Class MainViewModel

    ''' <summary>
    ''' This is the backing field. SetProperty raises PropertyChanged only when the value actually
    ''' changes.
    ''' </summary>
    Private _IsUseMarkedIndexOrder As Boolean
    ''' <summary>
    ''' Write the marked features in the order they were marked.
    ''' </summary>
    Public Property IsUseMarkedIndexOrder As Boolean
        Get
            Return _IsUseMarkedIndexOrder
        End Get
        Set(value As Boolean)
            SetProperty(_IsUseMarkedIndexOrder, value)
        End Set
    End Property

    ''' <summary>
    ''' The commands the last write added.
    ''' </summary>
    Public Property RecentAddedCommandsList As New ObservableCollection(Of ClsCommandWrapper)

    Private _Command_WriteToPP As RelayCommand(Of Object)
    Public ReadOnly Property Command_WriteToPP As ICommand
        Get
            ' The command can run only when features are loaded, PC-DMIS is connected, a part
            ' program is open and no background job is running.
            If _Command_WriteToPP Is Nothing Then
                _Command_WriteToPP = New RelayCommand(Of Object)(Sub(p) WriteToPP(),
                                                                 Function() AllCSVFeatures IsNot Nothing AndAlso IsPCDConnected AndAlso PcdApp.ActivePartProgram IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_WriteToPP
        End Get
    End Property

    ''' <summary>
    ''' The steps run in this order: the part program and current command are read on the UI thread,
    ''' the IPD defaults are loaded, the optional XML file is opened, and only then does the worker
    ''' write. Every early return happens before a file is created or the worker is started.
    ''' </summary>
    Private Sub WriteToPP()
        Dim cmds As PCDLRN.Commands = PcdApp.ActivePartProgram.Commands
        ' The current command is captured once and handed both to the writer's constructor and to
        ' the write call below.
        Dim cmd As PCDLRN.Command = cmds.CurrentCommand

        ' The IPD file is read again on every write, so a changed file or language takes effect on
        ' the next run. Nothing aborts the whole write without a message from this method.
        Dim ipd As IPDDefaults = New IPDFile().EinlesenDerIPDDatei(CSVSettings.IPDFileName, Language)
        If ipd Is Nothing Then Return
        ' This is set before the worker starts, so the features carry the same defaults that are
        ' also passed one by one to the writer.
        AllCSVFeatures.IPDDefaults = ipd

        If CSVSettings.IsXMLFileAskedFor Then
            Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Filter = "XML|*.xml", .DefaultExt = ".xml"}
            ' Cancelling the save dialog abandons the write, and no part program change is made.
            If dialog.ShowDialog() <> True Then Return
            ' The target file is created or overwritten in UTF-8 with indented elements.
            m_XMLTextWriter = New Xml.XmlTextWriter(dialog.FileName, Text.Encoding.UTF8) With {.Formatting = Xml.Formatting.Indented}
            ' 008 writes one <Command> element per command: they stand in one root element.
            m_XMLTextWriter.WriteStartDocument()
            m_XMLTextWriter.WriteStartElement("Commands")
        End If

        RunInBackground(Sub(worker, e)
                            Try
                                ' The writer is built and run on the worker. Its exceptions still
                                ' pass through Finally and then reach RunInBackground, which shows
                                ' them and skips the callback. On success, that callback gives the
                                ' grid a fresh list of FeaturePresenters.
                                Dim writer As New ClsWriteFeaturesToPP(Language, Nothing, PcdApp, cmds, cmd, CSVSettings.IsWriteGroups, Nothing, Nothing,
                                                                       ipd.DefAutoLine, ipd.DefAutoPlane, ipd.DefAutoCircle, ipd.DefAutoCylinder, ipd.DefAutoEdge,
                                                                       ipd.DefAutoRoundSlot, ipd.DefAutoSphere, ipd.DefAutoSquareSlot, ipd.DefAutoSurfacePoint,
                                                                       ipd.DefAutoVectorPoint, ipd.DefAutoPolygon,
                                                                       AllCSVFeatures, CSVSettings.IsWriteLabels, CSVSettings.IsWriteCSVGroup, worker,
                                                                       CSVSettings.IsXMLFileAskedFor, CInt(CSVSettings.Suchlauf1))
                                ' FeaturePresenters and AllCSVFeatures are handed over together.
                                ' IsUseMarkedIndexOrder chooses the marked order, and
                                ' RecentAddedCommandsList goes to the writer along with the
                                ' worker's event args.
                                writer.Schreibe_CSVFeaturesInsMessprogramm(FeaturePresenters, AllCSVFeatures, cmd, CSVSettings.IsWriteGroups, True,
                                                                           IsUseMarkedIndexOrder, RecentAddedCommandsList, e)
                            Finally
                                ' This runs on the worker thread after both success and failure.
                                ' WriteEndDocument also closes the still-open Commands element
                                ' before the file is flushed and closed.
                                If m_XMLTextWriter IsNot Nothing Then
                                    ' 008 closes the writer itself when its constructor fails.
                                    If m_XMLTextWriter.WriteState <> Xml.WriteState.Closed Then m_XMLTextWriter.WriteEndDocument()
                                    m_XMLTextWriter.Flush()
                                    m_XMLTextWriter.Close()
                                    ' The field is cleared so the next write starts without a
                                    ' writer unless a new XML file is asked for.
                                    m_XMLTextWriter = Nothing
                                End If
                            End Try
                        End Sub,
                        Sub(r) Me.Features = FeaturePresenters.ToList())
    End Sub

    Private _Command_VerifyMarkedFeatures As RelayCommand(Of Object)
    ''' <summary>
    ''' 006's checks of the marked features and operations against the active part program.
    ''' </summary>
    Public ReadOnly Property Command_VerifyMarkedFeatures As ICommand
        Get
            If _Command_VerifyMarkedFeatures Is Nothing Then
                _Command_VerifyMarkedFeatures = New RelayCommand(Of Object)(Sub(p)
                                                                                Dim cmds As PCDLRN.Commands = PcdApp.ActivePartProgram.Commands
                                                                                ' Verify_All runs on the worker with
                                                                                ' VERIFYANDUPDATESELECTED, and its result is passed
                                                                                ' through e.Result to the UI-thread callback.
                                                                                RunInBackground(Sub(worker, e) e.Result = AllCSVFeatures.Verify_All(cmds, Common.CommonEnumerations.ENUM_OPERATION.VERIFYANDUPDATESELECTED, worker),
                                                                                                Sub(r)
                                                                                                    ' The result is shown as text after the menu
                                                                                                    ' caption. A new list built from FeaturePresenters
                                                                                                    ' makes the grid rebind to the updated rows.
                                                                                                    StatusText = $"{Localize.MenuItems.VerifyMarkedFeatures}: {r.Result}"
                                                                                                    Me.Features = FeaturePresenters.ToList()
                                                                                                End Sub)
                                                                            End Sub,
                                                                            Function() AllCSVFeatures IsNot Nothing AndAlso IsPCDConnected AndAlso PcdApp.ActivePartProgram IsNot Nothing AndAlso Not IsBusy)
            End If
            Return _Command_VerifyMarkedFeatures
        End Get
    End Property

End Class
