' Builds a tree-view model whose children come from PCDLRN commands, and converts a toolkit
' command's internal commands into ordinary part-program commands. The constructors take either a
' raw Commands collection, which LoadChildren walks, or a wrapped collection. The wrapped
' collection is walked on one thread, or split into read areas handled by several threads that are
' all joined before the constructor returns. In each case every command goes to Create_Children
' with this instance as parent. ConvertToInnerCommands_FromBackgroundWorker fills the toolkit,
' collection, program and application fields that bwAsync_DoWork relies on, so the worker must be
' started only through that method.
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.Diagnostics


Namespace ViewModel_TreeView
''' <summary> represent a collection of commands
''' </summary>
Partial Public Class ViewModel_PCDCommands
    Inherits ViewModel_TreeView_Base

    ''' <summary>
    ''' Collection walked by LoadChildren; set only by the two constructors that take a
    ''' PCDLRN.Commands.
    ''' </summary>
    Private ReadOnly _Cmds As PCDLRN.Commands

    ''' <summary>
    ''' Worker used for progress reports; it stays Nothing in the parameterless and list
    ''' constructors, so Create_Children receives Nothing there.
    ''' </summary>
    Dim i_AsyncWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Unique ID of the toolkit command, captured before any writing so that bwAsync_DoWork can
    ''' find that command again with FindByUniqueID after inserting commands around it.
    ''' </summary>
    Dim uidESF As Common.PCDWrapper.ClsUID = Nothing

    ''' <summary>
    ''' Die in dieser Klasse ToolkitCmd definierte Klasse wird benötigt um die Instanz der PCDLRN.ToolkitInternalCommands Klasse zu speichern.
    ''' </summary>
    ''' <remarks></remarks>
    Dim ToolkitInternalCommands As PCDLRN.ToolkitInternalCommands

    ''' <summary>
    ''' Die in dieser Klasse ToolkitCmd definierte Klasse wird benötigt um die Instanz der PCDLRN.Command Klasse zu speichern.
    ''' </summary>
    ''' <remarks></remarks>
    Dim ToolkitCmd As PCDLRN.Command

    ''' <summary>
    ''' The Cmds variable is used to store the PCD Commands Collection
    ''' </summary>
    ''' <remarks></remarks>
    Dim Cmds As PCDLRN.Commands

    ''' <summary>
    ''' The Pp variable is used to store the PCD PartProgramm Collection
    ''' </summary>
    ''' <remarks></remarks>
    Dim Pp As PCDLRN.PartProgram

    ''' <summary>
    ''' The Pcd variable is used to store the PCD Application instance
    ''' </summary>
    ''' <remarks></remarks>
    Dim Pcd As PCDLRN.Application

    ''' <summary>
    ''' Set at the start of bwAsync_DoWork; the completion and progress handlers subtract it to get
    ''' elapsed time.
    ''' </summary>
    Dim i_StartTime As DateTime

    ''' <summary>
    ''' Default thread count, replaced by the NumberOfThreads resource when present and forced to 1
    ''' when multithreading is off.
    ''' </summary>
    Dim NumThreads As Integer = 32  ' Anzahl der Threads oder Tasks

    ''' <summary>
    ''' Running total of processed commands across all read-area threads; it is only changed under
    ''' _ThreadLock and is the progress value each thread reports.
    ''' </summary>
    Dim iCount As Integer
    Dim IsMultiThreadingEnabled As Boolean = False
    ''' <summary>
    ''' Number of processed commands between two progress reports when there are 200 or more
    ''' commands; always at least 1.
    ''' </summary>
    Dim UpdateIntervalValue As Integer
    ' Serializes the read-area threads: iCount, StatusbarInfo and the child collection are shared.
    Private ReadOnly _ThreadLock As New Object()


    Private _WCommandsWrapper As Common.PCDWrapper.ClsCommandsWrapper

    ''' <summary>
    ''' Creates an empty node without children.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing, False)
    End Sub

    ''' <summary>
    ''' Keeps the collection and builds the children at once; a Nothing collection leaves the node
    ''' empty.
    ''' </summary>
    Public Sub New(ByVal LocPCDCommands As PCDLRN.Commands)
        MyBase.New(Nothing, False)

        Try
            If LocPCDCommands Is Nothing Then Return

            _Cmds = LocPCDCommands
            Me.LoadChildren()

        Catch ex As Exception
            Dim s As String = String.Format("{0}", "ViewModel_PCDCommands", "Sub New(1)")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the single-argument constructor, but LoadChildren also reports progress through the
    ''' given worker, one report per command.
    ''' </summary>
    Public Sub New(ByVal LocPCDCommands As PCDLRN.Commands, ByRef _AsyncWorker As System.ComponentModel.BackgroundWorker)
        MyBase.New(Nothing, False)


        Try
            If LocPCDCommands Is Nothing Then Return
            i_AsyncWorker = _AsyncWorker
            _Cmds = LocPCDCommands
            Me.LoadChildren()

        Catch ex As Exception
            Dim s As String = String.Format("{0}", "ViewModel_PCDCommands", "Sub New(2)")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the children from a wrapped collection while updating the given status bar info. The
    ''' worker comes from _StatusbarInfo.AsyncWorker, not from the sender parameter; sender and e
    ''' only reach the thread work objects.
    ''' </summary>
    Public Sub New(ByVal _wrappedCommands As PCDWrapper.ClsCommandsWrapper,
                       ByVal _StatusbarInfo As Common.BasisKlassen.ClsStatusBarInfo,
                       ByVal sender As BackgroundWorker,
                       ByVal e As System.ComponentModel.DoWorkEventArgs)
        MyBase.New(Nothing, False)

        Dim myStopWatch As System.DateTime = DateTime.Now
        Try
            If _wrappedCommands Is Nothing Then Return
            Me.WCommandsWrapper = _wrappedCommands

            ' Both settings come from the WPF application resources, and their values are
            ' converted implicitly into the Boolean and Integer fields.
            Me.IsMultiThreadingEnabled = IIf(System.Windows.Application.Current.TryFindResource("IsMultiThreadingEnabled") IsNot Nothing, System.Windows.Application.Current.Resources("IsMultiThreadingEnabled"), False)
            Me.NumThreads = IIf(System.Windows.Application.Current.TryFindResource("NumberOfThreads") IsNot Nothing, System.Windows.Application.Current.Resources("NumberOfThreads"), 32)
            If Not Me.IsMultiThreadingEnabled Then
                Me.NumThreads = 1
            End If

            ' Without a worker the constructor returns before StatusbarInfo is set, and no
            ' children are created.
            If _StatusbarInfo.AsyncWorker Is Nothing Then Exit Sub
            Me.StatusbarInfo = _StatusbarInfo

            Me.i_AsyncWorker = _StatusbarInfo.AsyncWorker
            _StatusbarInfo.PGBMaximum = _wrappedCommands.Count

            Dim i_ThreadList As New List(Of Thread)
            ' Splits the commands into one read area per thread; ThreadWorkCreateChildren treats
            ' StartIndex and EndIndex as 1-based, because it reads item i - 1.
            Dim _ReadAreas As List(Of PCDWrapper.ClsReadArea) = PCDWrapper.ClsReadArea.CreateReadAreas(_wrappedCommands.Count, Me.NumThreads)

            'The Iterations per percent must be an integer, not real or e.g. 37.74
            Me.UpdateIntervalValue = _wrappedCommands.Count / 100
            ' The division above gives a Double that is rounded when stored in the Integer, with
            ' ties going to even. For example, 250 commands give 2.5 → 2, 150 give 1.5 → 2, and 49
            ' give 0.49 → 0, which this line raises to 1 so the Mod in ThreadWorkCreateChildren
            ' never divides by zero.
            Me.UpdateIntervalValue = IIf(Me.UpdateIntervalValue = 0, 1, Me.UpdateIntervalValue)

            ' The counter is reset before any thread starts, because all threads increment it.
            If Me.IsMultiThreadingEnabled Then

                Me.iCount = 0
                For i As Integer = 1 To Me.NumThreads
                    ' Each thread gets its own work object holding its number i and the read area
                    ' at i - 1, so thread 1 handles the first area.
                    Dim _thread As New Thread(Sub(a) Me.ThreadWorkCreateChildren(a))
                    Dim _threadWorkObject As PCDWrapper.ClsCommandsWrapper.ClsThreadWorkObject
                    _threadWorkObject = New PCDWrapper.ClsCommandsWrapper.ClsThreadWorkObject(_thread, i, _ReadAreas(i - 1), sender, e)
                    'all Threads are created & started 
                    i_ThreadList.Add(_thread)
                    _thread.Start(_threadWorkObject)
                Next

                Console.WriteLine("Main thread: Call Join(), to wait until all ThreadProc ends.")
                ' Join makes the constructor block until every read area has been processed, so
                ' the children are complete when the constructor returns.
                For Each _Thread As Thread In i_ThreadList
                    _Thread.Join()
                Next

            Else
                ' Single-threaded path: status and progress are updated for every command. IndexOf
                ' returns the first matching position, so the reported progress is that 0-based
                ' position while Value shows the 1-based one.
                For Each _wrappedCommand As PCDWrapper.ClsCommandWrapper In _wrappedCommands
                    Dim iIndex As Integer = _wrappedCommands.IndexOf(_wrappedCommand)

                    _StatusbarInfo.Value = iIndex + 1
                    _StatusbarInfo.AnyKindOfObject = _wrappedCommand

                    Create_Children(_wrappedCommand, Me, Me.i_AsyncWorker)
                    Me.i_AsyncWorker.ReportProgress(iIndex, _StatusbarInfo)
                Next

            End If

            ' Elapsed time is written to the trace output as minutes and seconds only.
            Dim myStopWatchSpan As System.TimeSpan = DateTime.Now - myStopWatch
            System.Diagnostics.Trace.WriteLine($"Time for {NameOf(ViewModel_PCDCommands)} Sub New(): {myStopWatchSpan:mm\:ss}")

        Catch ex As Exception
            ' The format string uses only its first argument, so the message box title is the
            ' class name alone.
            Dim s As String = String.Format("{0}", "ViewModel_PCDCommands", "Sub New(3)")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Builds children from the inner Cmd of each wrapper, with no status bar or progress
    ''' reporting.
    ''' </summary>
    Public Sub New(LocPCDCommands As List(Of PCDWrapper.ClsCommandWrapper))
        MyBase.New(Nothing, False)

        Try
            If LocPCDCommands Is Nothing Then Exit Sub

            For Each _wrappedCommand As PCDWrapper.ClsCommandWrapper In LocPCDCommands
                Create_Children(_wrappedCommand.Cmd, Me, Me.i_AsyncWorker)
            Next

        Catch ex As Exception
            Dim s As String = String.Format("{0}", "ViewModel_PCDCommands", "Sub New(4)")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Public Property WCommandsWrapper As Common.PCDWrapper.ClsCommandsWrapper
        Get
            Return _WCommandsWrapper
        End Get
        Set(value As Common.PCDWrapper.ClsCommandsWrapper)
            _WCommandsWrapper = value
        End Set
    End Property

    Private _IsModified As Boolean
    ''' <summary>
    ''' Setting the property always raises PropertyChanged, even when the value does not change.
    ''' </summary>
    Public Property IsModified As Boolean
        Get
            Return _IsModified
        End Get
        Set(value As Boolean)
            _IsModified = value
            Me.OnPropertyChanged(NameOf(IsModified))
        End Set
    End Property

    ''' <summary>
    ''' This Sub convert the Command Collectioon of a Toolkit Command in Commands context
    ''' </summary>
    ''' <param name="_PCDToolkitInternalCommandsViewModel"></param>
    ''' <remarks>Change to Bacgroundworker</remarks>
    Public Sub ConvertToInnerCommands_FromBackgroundWorker(ByVal _PCDToolkitInternalCommandsViewModel As ViewModel_PCDToolkitInternalCommands)
        ' A new worker is created and wired on every call, so handlers from earlier calls stay on
        ' their own worker objects.
        Try
            Me.i_AsyncWorker = New System.ComponentModel.BackgroundWorker()
            AddHandler Me.i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged
            AddHandler Me.i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted
            AddHandler Me.i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork

            Me.i_AsyncWorker.WorkerReportsProgress = True
            Me.i_AsyncWorker.WorkerSupportsCancellation = True

            Me.ToolkitInternalCommands = _PCDToolkitInternalCommandsViewModel.ToolkitInternalCommands
            ' The parent of the internal commands is taken to be the toolkit command; the message
            ' below stops the conversion when it is not one.
            Me.ToolkitCmd = Me.ToolkitInternalCommands.Parent

            If Me.ToolkitCmd.IsToolkitCommand = False Then
                MessageBox.Show("The current selected command is not a  toolkit command.", "No a Toolkit Command", MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If

            ' The ID is captured before the worker runs, because bwAsync_DoWork uses it to find
            ' this command again after inserting commands.
            Me.uidESF = New Common.PCDWrapper.ClsUID(ToolkitCmd)

            'Iniatilize  important PCD PP variables
            Me.Cmds = Me.ToolkitCmd.Parent
            ' Walks up from the toolkit command to its collection, part program and application;
            ' bwAsync_DoWork inserts into this collection and switches arms on this program.
            Me.Pp = Me.Cmds.Parent
            Me.Pcd = Me.Pp.Application

            If Me.Pcd Is Nothing Then Exit Sub
            If Me.Pp Is Nothing Then Exit Sub

            'Init StatusbarInfo
            Dim _StatusbarInfo As New Common.BasisKlassen.ClsStatusBarInfo With {.AsyncWorker = Me.i_AsyncWorker}
            ' The progress bar is sized to the number of internal commands; bwAsync_DoWork reports
            ' one step per command in each of its two loops.
            _StatusbarInfo.ProgressbarOne.Maximum = Me.ToolkitInternalCommands.Count
            _StatusbarInfo.ProgressbarOne.Visibility = System.Windows.Visibility.Visible
            _StatusbarInfo.ProgressbarOne.Value = 0
            _StatusbarInfo.Cursor = System.Windows.Input.Cursors.Wait
            _StatusbarInfo.AsyncWorker.WorkerReportsProgress = True
            _StatusbarInfo.AsyncWorker.WorkerSupportsCancellation = True

            ' ... Start Information
            _StatusbarInfo.AsyncWorker.ReportProgress(1, _StatusbarInfo)

            ' The application is hidden while the commands are written; it is made visible again
            ' in bwAsync_RunWorkerCompleted, or at once if an exception is raised here.
            Me.Pcd.Visible = False

            If Me.i_AsyncWorker.IsBusy Then
                Me.i_AsyncWorker.CancelAsync()
            Else
                Me.i_AsyncWorker.RunWorkerAsync()
            End If

        Catch ex As Exception
            If Me.Pcd Is Nothing = False Then Me.Pcd.Visible = True
            MessageBox.Show(ex.Message, "Module_ConvertToInnerCommands - ConvertToInnerCommands_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on one worker thread and processes the commands of its read area. The whole body of
    ''' each iteration, including Create_Children, runs under _ThreadLock, so only one thread works
    ''' at a time, and children from different areas are added in whatever order the threads obtain
    ''' the lock.
    ''' </summary>
    Public Sub ThreadWorkCreateChildren(ByVal _ThreadWorkObject As PCDWrapper.ClsCommandsWrapper.ClsThreadWorkObject)
        Try

            With _ThreadWorkObject.ReadArea
                Dim _wrappedCommand As PCDWrapper.ClsCommandWrapper
                For i As Integer = .StartIndex To .EndIndex
                    SyncLock _ThreadLock
                    iCount += 1 : _wrappedCommand = Me.WCommandsWrapper(i - 1)
                    Me.StatusbarInfo.AnyKindOfObject = _wrappedCommand
                    Me.StatusbarInfo.Value = iCount
                    ' Small collections report every command. From 200 commands on, only every
                    ' UpdateIntervalValue-th total is reported: 1000 commands give an interval of
                    ' 10 and reports at 10, 20, … 1000, so 100 reports in all.
                    If Me.WCommandsWrapper.Count < 200 Then
                        Me.i_AsyncWorker.ReportProgress(iCount, Me.StatusbarInfo)
                    Else
                        If iCount Mod Me.UpdateIntervalValue = 0 Then
                            Me.i_AsyncWorker.ReportProgress(iCount, Me.StatusbarInfo)
                        End If
                    End If
                    Create_Children(_wrappedCommand, Me, Me.i_AsyncWorker)
                    End SyncLock
                Next
            End With
        Catch ex As Exception
            ' An exception ends only this thread's read area; the other threads continue, and Join
            ' in the constructor still returns.
            Dim s As String = String.Format("{0} - {1}", "ViewModel_PCDCommands", "ThreadWorkCreateChildren")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


#Region "BackgrounWorker  Methoden"

    ''' <summary>
    ''' Writes the toolkit command's internal commands into the part program. First it sets the arm,
    ''' sorts the commands by type and writes a recall alignment. Then it places a group after the
    ''' toolkit command and writes each command inside that group, removes the recall alignment and
    ''' resets the insertion point after the toolkit command.
    ''' </summary>
    Private Sub bwAsync_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim _RecallCommand As PCDLRN.Command = Nothing
        Try
            Me.i_StartTime = System.DateTime.Now

            Dim GroupStart As PCDLRN.Command = Nothing
            Dim GroupEnd As PCDLRN.Command = Nothing


            'Clear a Dictionary
            Common.WriteToPCD.WriteFeaturesToPP.Module_PublicProperties._ListAliasesForTempIDs.Clear()

            Me.Cmds.InsertionPointAfter(Me.ToolkitCmd)

            '  Wenn Hauptarm / Slave Arm dann kommen hier die entscheidungsblocks
            Dim _NominalArmNumber As Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT
            ' When both flags are set, the slave-arm check below wins because it runs second. When
            ' neither is set, the arm number keeps its default value and CurrentArm is left
            ' unchanged.
            If Me.ToolkitCmd.MasterArm Then
                _NominalArmNumber = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.ARM1
                Me.Pp.CurrentArm = 1
            End If
            If Me.ToolkitCmd.SlaveArm Then
                _NominalArmNumber = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.ARM2
                Me.Pp.CurrentArm = 2
            End If

            Dim _ListNoDimesion As New List(Of PCDLRN.Command)
            Dim _ListDimesion As New List(Of PCDLRN.Command)

            Dim _StatusbarInfo As New Common.BasisKlassen.ClsStatusBarInfo With {.PGBMaximum = Me.ToolkitCmd.ToolkitInternalCommands.Count}

            For i = 1 To Me.ToolkitCmd.ToolkitInternalCommands.Count
                Dim _toolkitInternalCmd As PCDLRN.Command = Me.ToolkitCmd.ToolkitInternalCommands.Item(i)

                Me.i_AsyncWorker.ReportProgress(i, _StatusbarInfo)

                ' Only the listed type codes are written. Every other command goes into
                ' _ListNoDimesion, which only triggers a debugger break and is not written.
                Select Case _toolkitInternalCmd.Type
                    Case 1, 2, 3, 4, 5, 6, 10, 19, 72, 73, 74, 78,
                         100, 101, 102, 103, 104, 150, 155, 170, 192, 195,
                         202, 204, 205, 206, 207, 208, 209, 213,
                         506, 508, 511, 512, 513, 515, 516, 517, 521, 522, 525,
                         541, 546, 571, 574, 575, 578, 590, 597, 602, 615,
                         1000, 1001, 1002, 1003, 1004, 1005, 1008, 1012, 1014
                        _ListDimesion.Add(_toolkitInternalCmd)
                        Continue For
                End Select
                _ListNoDimesion.Add(_toolkitInternalCmd)
            Next

            If _ListNoDimesion.Count > 0 Then
                If Debugger.IsAttached Then Debugger.Break()
            End If

            ' The returned recall command is temporary; it is removed after the loop, and also in
            ' the Catch block when writing fails.
            _RecallCommand = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_WKS_RecallAlignmentExternal(Me.ToolkitCmd)

            ' The stored reference is replaced by a new lookup through the saved unique ID before
            ' the group is placed after the command.
            Me.ToolkitCmd = Me.Cmds.FindByUniqueID(Me.uidESF.Hi, Me.uidESF.Lo)

            'Placed Group
            Common.WriteToPCD.Write_CommandsToPP.Write_Group.Schreibe_GroupCommandStartEnd(Me.ToolkitCmd, Me.ToolkitCmd.ID & "_TELRILIN", GroupStart, GroupEnd)
            ' From here on, every writer gets the group start as its anchor c, which is never
            ' advanced inside the loop.
            Me.ToolkitCmd = GroupStart
            Me.Cmds.InsertionPointAfter(Me.ToolkitCmd)

            Dim c As PCDLRN.Command = Me.ToolkitCmd

            For Each _toolkitInternalCmd In _ListDimesion
                ' IndexOf gives the first position of the command, and that position is the
                ' reported progress.
                Dim iIndex As Integer = _ListDimesion.IndexOf(_toolkitInternalCmd)

                Me.i_AsyncWorker.ReportProgress(iIndex, _StatusbarInfo)

                Dim _NewCmd As PCDLRN.Command = Nothing
                ' The first category that matches decides the writer, so a command that is both
                ' flow control and a feature is written as flow control. Each of these jumps to
                ' LblNext1 and skips the insertion-point update below.
                If _toolkitInternalCmd.IsFlowControl Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_FlowControlCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsAlignment Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_AlignmentCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsFeature Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_FeatureCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsModal Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_ModalCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsMove Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_MoveCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsComment Then _NewCmd = Common.WriteToPCD.Write_CommentCommands.Schreibe_SET_COMMENT(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1
                If _toolkitInternalCmd.IsDimension Then _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_DimensionCommand(c, _toolkitInternalCmd, _NominalArmNumber) : GoTo LblNext1

                ' Hier nochmals alle DMIS Kommandos aufgeschlüsselt, die geschrieben werden können
                Select Case _toolkitInternalCmd.Type
                    Case 19
                        _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_AlignmentCommand(c, _toolkitInternalCmd, _NominalArmNumber)
                        GoTo LblNext1
                    Case 213
                        _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_FeatureCommand(c, _toolkitInternalCmd, _NominalArmNumber)
                        GoTo LblNext1
                    Case 1001
                        _NewCmd = Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Schreibe_DimensionCommand(c, _toolkitInternalCmd, _NominalArmNumber)
                End Select
                If _NewCmd IsNot Nothing Then
                    Me.Cmds.InsertionPointAfter(_NewCmd)
                End If
LblNext1:
            Next

            ' The recall alignment is deleted once all commands have been written.
            If _RecallCommand IsNot Nothing Then
                _RecallCommand.Remove()
                _RecallCommand = Nothing
            End If

            ' The toolkit command is looked up again by its unique ID so that the insertion point
            ' ends up directly after it.
            Me.ToolkitCmd = Me.Cmds.FindByUniqueID(Me.uidESF.Hi, Me.uidESF.Lo)
            Me.Cmds.InsertionPointAfter(Me.ToolkitCmd)

        Catch ex As Exception
            If Me.Pcd Is Nothing = False Then Me.Pcd.Visible = True
            ' The recall alignment is removed on failure too, and the error goes on to
            ' RunWorkerCompleted, which shows it.
            If _RecallCommand IsNot Nothing Then _RecallCommand.Remove()
            ' Rethrowing sends the exception to the worker, which passes it to
            ' bwAsync_RunWorkerCompleted as e.Error.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the error from bwAsync_DoWork if there is one; otherwise, when the run was not
    ''' cancelled, it builds the run time as text. The Finally block makes the application visible
    ''' again in every case.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Dim s As String = $"{NameOf(ViewModel_PCDCommands)} - {NameOf(bwAsync_RunWorkerCompleted)}"
        Try
            If e.Error IsNot Nothing Then
                System.Windows.MessageBox.Show(e.Error.Message)
            Else
                If e.Cancelled Then

                Else
                    Dim _CurrentTime As DateTime = System.DateTime.Now

                    ' The time is formatted as hh:mm:ss from the Hours, Minutes and Seconds parts:
                    ' 3725 seconds give "01:02:05". Whole days are not included in the hours.
                    Dim ts As TimeSpan = New TimeSpan(_CurrentTime.Ticks - Me.i_StartTime.Ticks)

                    Dim _RunTime As String = "Time to Convert the inner commands :"

                    Dim msg As String = String.Empty
                    msg += _RunTime & vbCrLf
                    msg += vbCrLf
                    msg += "      " & ts.Hours.ToString.PadLeft(2, "0"c) & ":" & ts.Minutes.ToString.PadLeft(2, "0"c) & ":" & ts.Seconds.ToString.PadLeft(2, "0"c)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Error)

        Finally
            If Me.Pcd Is Nothing = False Then Me.Pcd.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Computes the elapsed time as hh:mm:ss and casts the user state to ClsStatusBarInfo. If
    ''' either step fails, the application is made visible again before the error is shown.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            Dim ReportText As Object = e.UserState

            Dim _CurrentTime As DateTime = System.DateTime.Now
            Dim ts As TimeSpan = New TimeSpan(_CurrentTime.Ticks - Me.i_StartTime.Ticks)

            Dim _RunTime As String = ts.Hours.ToString.PadLeft(2, "0"c) & ":" & ts.Minutes.ToString.PadLeft(2, "0"c) & ":" & ts.Seconds.ToString.PadLeft(2, "0"c)

            Dim myStatusbarInfo As BasisKlassen.ClsStatusBarInfo = TryCast(e.UserState, BasisKlassen.ClsStatusBarInfo)
        Catch ex As Exception
            If Me.Pcd Is Nothing = False Then Me.Pcd.Visible = True
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged()", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Walks the 1-based PCDLRN collection. Before each command is turned into children, the
    ''' insertion point is moved after it, and progress equals the command's position.
    ''' </summary>
    Protected Overrides Sub LoadChildren()
        Try
            For iCmd As Integer = 1 To Me._Cmds.Count
                Dim myCmd As PCDLRN.Command = Me._Cmds.Item(iCmd)
                Me._Cmds.InsertionPointAfter(myCmd)
                Create_Children(myCmd, Me, Me.i_AsyncWorker)
                If i_AsyncWorker IsNot Nothing Then
                    i_AsyncWorker.ReportProgress(iCmd)
                End If
            Next

        Catch ex As Exception
            Dim s As String = String.Format("{0} - {1}", "ViewModel_PCDCommands", "LoadChildren")
            MessageBox.Show(ex.Message, s, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

End Class

End Namespace
