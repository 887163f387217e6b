' Gathers, for one VWFeature, the PCDLRN commands that build it and sorts them into typed wrapper
' collections. The parameterized constructor stores the feature, the flat command list (CM_PPCmds)
' and the grouped command list, and creates the empty collections.
' FillVWFeatureInPCD_FromBackgroundWorker then fills them on a worker thread while the caller
' waits. GetPCDCommandsOfFeature finds the feature's span in CM_PPCmds between its "_S" and "_E"
' marker IDs. RefreshPP, RefreshDimensions and ReadNominals then walk that span or the filled
' collections, so they need the constructor and the fill to have run first.
Imports System.ComponentModel
Imports System.Windows

Namespace ProcessINSFile
  <Serializable()> _
  Public Class ChangeManager_VWFeatureInPCD
    ''' <summary>
    ''' A new worker is created on each FillVWFeatureInPCD_FromBackgroundWorker call.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' The grouped command list, where each element is one group of commands. Only the
    ''' parameterized constructor sets it, and bwAsync_DoWork reads it.
    ''' </summary>
    Private i_ListOfVWFeatureCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandsClass
    Private _VWFeature As ClsVWFeature
    ''' <summary>
    ''' Leaves every collection and list Nothing, so FillVWFeatureInPCD_FromBackgroundWorker and the
    ''' refresh methods have nothing to work on after this constructor.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only builds the empty collections. Classifying the grouped commands happens later, in
    ''' FillVWFeatureInPCD_FromBackgroundWorker. An exception shows a message, and every assignment
    ''' after the failing step stays unset.
    ''' </summary>
    Public Sub New(ByRef curVWFeature As ClsVWFeature, _
                   ByRef _PCDPPCmds As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass, _
                   ByVal ListOfAllVWFeatureCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandsClass _
                  )
      Try
        Me.VWFeature = curVWFeature
        Me.CM_PPCmds = _PCDPPCmds

        ' Each collection receives Me as its owner, so its wrappers can reach this feature object.
        Me._CM_VWFeatureCommands = New ChangeManager_VWFeatureCommands(Me)
        Me._CM_FeatCmds = New ChangeManager_FeatCmds(Me)
        Me._CM_AlignCmds = New ChangeManager_AlignCmds(Me)
        Me._CM_DimCmds = New ChangeManager_DimCmds(Me)
        Me._CM_TraceFieldCmds = New ChangeManager_TraceFieldCmds(Me)

        ' The FIDES comment wrapper exists only when the grouped list has at least one FIDES line;
        ' otherwise CM_FidesComment stays Nothing.
        If ListOfAllVWFeatureCommands.ListOfFidesLines.Count > 0 Then
          Me._CM_FidesComment = New ChangeManager_CommentCmdClass(ListOfAllVWFeatureCommands.FidesComment, Me)
        End If

        ' The label wrapper is created only when the grouped list carries an IXVIVANIpp feature
        ' label.
        If ListOfAllVWFeatureCommands.IXVIVANIppFeatureLabel IsNot Nothing Then
          Me._CM_IXVIVANIppFeatureLabel = New ChangeManager_FlowCmdClass(ListOfAllVWFeatureCommands.IXVIVANIppFeatureLabel, Me)
        End If
        ' Needs more than one comment line; with exactly one, CM_IXVIVANIppFeatureComment stays
        ' Nothing.
        If ListOfAllVWFeatureCommands.ListOfIXVIVANIppFeatureComments.Count > 1 Then
          Me._CM_IXVIVANIppFeatureComment = New ChangeManager_CommentCmdClass(ListOfAllVWFeatureCommands.IXVIVANIppFeatureComment, Me)
        End If

        ' Back-reference from the feature to this object. It is set before
        ' i_ListOfVWFeatureCommands, so an exception here leaves that list unset.
        curVWFeature.CM_VWFeatureInPCD = Me
        ' The filling step needs this list, so it must be assigned before
        ' FillVWFeatureInPCD_FromBackgroundWorker is called.
        i_ListOfVWFeatureCommands = ListOfAllVWFeatureCommands
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD  - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Finally

      End Try
    End Sub
#Region " Properties "
    Public Property VWFeature() As ClsVWFeature
      Get
        Return Me._VWFeature
      End Get
      Set(ByVal Value As ClsVWFeature)
        Me._VWFeature = Value
      End Set
    End Property


    ''' <summary>
    ''' The constructor does not assign this or the next collection; both stay Nothing unless set
    ''' through their properties.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_RotateOffset_AlignCmds As ChangeManager_RotateOffset_AlignCmds
    Public Property CM_RotateOffset_AlignCmds() As ChangeManager_RotateOffset_AlignCmds
      Get
        Return Me._CM_RotateOffset_AlignCmds
      End Get
      Set(ByVal Value As ChangeManager_RotateOffset_AlignCmds)
        Me._CM_RotateOffset_AlignCmds = Value
      End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_TransOffset_AlignCmds_Kontourpoint As ChangeManager_TransOffset_AlignCmds
    Public Property CM_TransOffset_AlignCmds_Kontourpoint() As ChangeManager_TransOffset_AlignCmds
      Get
        Return Me._CM_TransOffset_AlignCmds_Kontourpoint
      End Get
      Set(ByVal Value As ChangeManager_TransOffset_AlignCmds)
        Me._CM_TransOffset_AlignCmds_Kontourpoint = Value
      End Set
    End Property

    ''' <summary>
    ''' Holds the feature, alignment and move wrappers in the order their groups appear in the
    ''' grouped list. RefreshVWFeature and ReadNominals walk them in that order.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_VWFeatureCommands As ChangeManager_VWFeatureCommands
    Public Property CM_VWFeatureCommands() As ChangeManager_VWFeatureCommands
      Get
        Return Me._CM_VWFeatureCommands
      End Get
      Set(ByVal Value As ChangeManager_VWFeatureCommands)
        Me._CM_VWFeatureCommands = Value
      End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_TransOffset_AlignCmds As ChangeManager_TransOffset_AlignCmds
    Public Property CM_TransOffset_AlignCmds() As ChangeManager_TransOffset_AlignCmds
      Get
        Return Me._CM_TransOffset_AlignCmds
      End Get
      Set(ByVal Value As ChangeManager_TransOffset_AlignCmds)
        Me._CM_TransOffset_AlignCmds = Value
      End Set
    End Property

    ''' <summary>
    ''' Holds only alignment wrappers. RefreshVWFeature uses positions in this list to find the
    ''' previous alignment of a chain.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_AlignCmds As ChangeManager_AlignCmds
    Public Property CM_AlignCmds() As ChangeManager_AlignCmds
      Get
        Return Me._CM_AlignCmds
      End Get
      Set(ByVal Value As ChangeManager_AlignCmds)
        Me._CM_AlignCmds = Value
      End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_FeatCmds As ChangeManager_FeatCmds
    Public Property CM_FeatCmds() As ChangeManager_FeatCmds
      Get
        Return Me._CM_FeatCmds
      End Get
      Set(ByVal Value As ChangeManager_FeatCmds)
        Me._CM_FeatCmds = Value
      End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_TraceFieldCmds As ChangeManager_TraceFieldCmds
    Public Property CM_TraceFieldCmds() As ChangeManager_TraceFieldCmds
      Get
        Return Me._CM_TraceFieldCmds
      End Get
      Set(ByVal Value As ChangeManager_TraceFieldCmds)
        Me._CM_TraceFieldCmds = Value
      End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_DimCmds As ChangeManager_DimCmds
    Public Property CM_DimCmds() As ChangeManager_DimCmds
      Get
        Return Me._CM_DimCmds
      End Get
      Set(ByVal Value As ChangeManager_DimCmds)
        Me._CM_DimCmds = Value
      End Set
    End Property

    ''' <summary>
    ''' Flat command sequence for the program. GetPCDCommandsOfFeature searches it by index for the
    ''' feature's markers.
    ''' </summary>
    Private _CM_PPCmds As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
    Public Property CM_PPCmds() As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
      Get
        Return Me._CM_PPCmds
      End Get
      Set(ByVal Value As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass)
        Me._CM_PPCmds = Value
      End Set
    End Property


    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_FidesComment As ChangeManager_CommentCmdClass
    Public Property CM_FidesComment() As ChangeManager_CommentCmdClass
      Get
        Return Me._CM_FidesComment
      End Get
      Set(ByVal Value As ChangeManager_CommentCmdClass)
        Me._CM_FidesComment = Value
      End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_IXVIVANIppFeatureComment As ChangeManager_CommentCmdClass
    Public Property CM_IXVIVANIppFeatureComment() As ChangeManager_CommentCmdClass
      Get
        Return Me._CM_IXVIVANIppFeatureComment
      End Get
      Set(ByVal Value As ChangeManager_CommentCmdClass)
        Me._CM_IXVIVANIppFeatureComment = Value
      End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _CM_IXVIVANIppFeatureLabel As ChangeManager_FlowCmdClass
    Public Property CM_IXVIVANIppFeatureLabel() As ChangeManager_FlowCmdClass
      Get
        Return Me._CM_IXVIVANIppFeatureLabel
      End Get
      Set(ByVal Value As ChangeManager_FlowCmdClass)
        Me._CM_IXVIVANIppFeatureLabel = Value
      End Set
    End Property


    ''' <summary>
    ''' Not read or written anywhere in this class except through the property.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Protected _PCDCurrentCommand As PCDLRN.Command
    Public Property PCDCurrentCommand() As PCDLRN.Command
      Get
        Return Me._PCDCurrentCommand
      End Get
      Set(ByVal Value As PCDLRN.Command)
        Me._PCDCurrentCommand = Value
      End Set
    End Property


#End Region 'Properties

    ''' <summary>
    ''' Returns the commands from the "&lt;ID&gt;_S" marker through the "&lt;ID&gt;_E" marker, both
    ''' included. It returns Nothing when the start marker, either end marker, or the whole search
    ''' fails.
    ''' </summary>
    Public Function GetPCDCommandsOfFeature() As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass
      Dim _FeatureCommands As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass = Nothing
      Try
        Dim PCDIndexFirstCommandOfFeature As Integer = -1
        Dim PCDIndexLastCommandOfFeature As Integer = -1

        ' The end and start markers are found by exact ID match on these suffixed strings.
        Dim sCommandID_VWF_E As String = Me.VWFeature.ID & "_E"
        Dim sCommandID_VWF_S As String = Me.VWFeature.ID & "_S"

        Dim vwFeatureCommands As New Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass

        ' This command is the anchor; both searches start at its index, so the start index is
        ' never above the end index.
        Dim PCDCommand_FeatureStartMarker As PCDLRN.Command = Me.CM_PPCmds.FindByFeatureID(Me.VWFeature.ID)

        If PCDCommand_FeatureStartMarker Is Nothing Then
          Return Nothing
        End If

        ' Upper bound used to stop the forward search at the end of the list.
        Dim LastIndex_CM_PPCmds As Integer = CM_PPCmds.Count - 1
        'Determine last index of the feature_end_command
        Dim feature_E_Index As Integer = CM_PPCmds.IndexOf(PCDCommand_FeatureStartMarker)
        ' Looks at up to 201 commands from the anchor onward. Example: anchor at 10 checks 10
        ' through 210, or up to Count-1 if the list is shorter.
        For STARTMARKER_add_Index As Integer = feature_E_Index To feature_E_Index + 200
          If STARTMARKER_add_Index > LastIndex_CM_PPCmds Then
            Exit For
          End If
          ' The first match wins, so a later command with the same "_E" ID is ignored.
          If String.Equals(CM_PPCmds(STARTMARKER_add_Index).ID, sCommandID_VWF_E) Then
            PCDIndexLastCommandOfFeature = STARTMARKER_add_Index
            Exit For
          End If
        Next STARTMARKER_add_Index

        'Determine index of the feature_start_command
        Dim feature_S_Index As Integer = CM_PPCmds.IndexOf(PCDCommand_FeatureStartMarker)
        ' The search stops below index 0, so index 0 is still examined.
        For STARTMARKER_add_Index As Integer = feature_S_Index To feature_S_Index - 200 Step -1
          ' The backward search covers at most 201 commands. Example: anchor at 10 checks 10 down
          ' to 0.
          If STARTMARKER_add_Index < 0 Then
            Exit For
          End If
          If String.Equals(CM_PPCmds(STARTMARKER_add_Index).ID, sCommandID_VWF_S) Then
            PCDIndexFirstCommandOfFeature = STARTMARKER_add_Index
            Exit For
          End If
        Next STARTMARKER_add_Index

        ' Both markers must be found. Example: "_S" at 8 and "_E" at 25 gives the 18 commands at
        ' indices 8 through 25.
        If PCDIndexFirstCommandOfFeature >= 0 AndAlso PCDIndexLastCommandOfFeature >= 0 Then
          'Ok build an enituty like we are looking for.
          For STARTMARKER_add_Index As Integer = PCDIndexFirstCommandOfFeature To PCDIndexLastCommandOfFeature
            vwFeatureCommands.Add(CM_PPCmds(STARTMARKER_add_Index))
          Next STARTMARKER_add_Index
        Else
          Return Nothing
        End If

        _FeatureCommands = vwFeatureCommands

      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD  - GetPCDCommandsOfFeature()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      ' Still Nothing if an exception was caught above.
      Return _FeatureCommands
    End Function 'GetPCDCommandsOfFeature

    ''' <summary>
    ''' Redraws every command in the feature's marker span. When that span is Nothing, For Each
    ''' throws, a message is shown, and the result is False.
    ''' </summary>
    Public Function RefreshPP() As Boolean
      Dim bReturnValue As Boolean = False
      Try
        For Each PCDCommand As PCDLRN.Command In Me.GetPCDCommandsOfFeature()
          PCDCommand.ReDraw()
        Next PCDCommand
        bReturnValue = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD  - RefreshPP()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return bReturnValue
    End Function 'RefreshPP

    ''' <summary>
    ''' Redraws every axis command of every dimension wrapper. It returns True only when no redraw
    ''' throws.
    ''' </summary>
    Public Function RefreshDimensions() As Boolean
      Dim bReturnValue As Boolean = False
      Try
        ' CM_DimCmds is created empty, and no code here adds to it, so this loop redraws only what
        ' was added from outside.
        For Each dimCmd As ChangeManager_DimCmd In Me.CM_DimCmds
          For Each PCDCommand As PCDLRN.Command In dimCmd.DimensionAxis
            ' redraw dimensions
            PCDCommand.ReDraw()
          Next
        Next dimCmd
        bReturnValue = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD  - RefreshDimensions()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return bReturnValue
    End Function 'RefreshDimensions

    ''' <summary>
    ''' Calls each wrapper's read method by its runtime type: feature and move wrappers read
    ''' nominals, and alignment wrappers read the alignment. It returns False after the first
    ''' exception.
    ''' </summary>
    Public Function ReadNominals() As Boolean
      Dim bReturnValue As Boolean = False
      Try
        ' The loop variable is typed as PCDCommandClass, so each element is converted to that type
        ' before the TryCasts. The three checks are independent of each other.
        For Each PCDCmd As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass In Me.CM_VWFeatureCommands
          Dim FeatureCommand As ChangeManager_FeatCmd = TryCast(PCDCmd, ChangeManager_FeatCmd)
          Dim AlignCommand As ChangeManager_AlignCmd = TryCast(PCDCmd, ChangeManager_AlignCmd)
          Dim MoveCommand As ChangeManager_Move = TryCast(PCDCmd, ChangeManager_Move)
          If FeatureCommand IsNot Nothing Then
            FeatureCommand.ReadNominals()
          End If


          If MoveCommand IsNot Nothing Then
            MoveCommand.ReadNominals()
          End If

          If AlignCommand IsNot Nothing Then
            AlignCommand.ReadAlignment()
          End If
        Next PCDCmd
        bReturnValue = True
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD  - ReadNominals()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return bReturnValue
    End Function ' ReadNominals


    ''' <summary>
    ''' Runs bwAsync_DoWork on a background thread but blocks the caller until it finishes. When
    ''' this returns, the collections hold the classified commands.
    ''' </summary>
    Public Sub FillVWFeatureInPCD_FromBackgroundWorker()
      Try
        ' Handlers are attached to the new instance each time, so a handler never fires twice for
        ' one run.
        Me.i_AsyncWorker = New BackgroundWorker()
        AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged
        AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted
        AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork
        ' Enabled, but bwAsync_DoWork never reports progress.
        i_AsyncWorker.WorkerReportsProgress = True

        If Me.i_AsyncWorker.IsBusy Then
          Me.i_AsyncWorker.CancelAsync()
        Else
          Me.i_AsyncWorker.RunWorkerAsync()
        End If

        ' Polls every 10 ms until the worker is no longer busy. This is what makes the call
        ' synchronous for the caller.
        While Me.i_AsyncWorker.IsBusy
          System.Threading.Thread.Sleep(10)
        End While
      Catch ex As Exception
        MessageBox.Show(ex.Message, "ChangeManager_VWFeatureInPCD - FillVWFeatureInPCD_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Finally
      End Try
    End Sub
    ''' <summary>
    ''' Turns each command group of the grouped list into a wrapper, decided by the first command of
    ''' the group. Groups with no commands are skipped.
    ''' </summary>
    Private Sub bwAsync_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
      Try

        For Each curVWFeaturePCDCommand As Common.ProcessThePPCommands.ProcessThePPCommands.PCDCommandClass In Me.i_ListOfVWFeatureCommands
          Dim index As Integer = Me.i_ListOfVWFeatureCommands.IndexOf(curVWFeaturePCDCommand)
          If curVWFeaturePCDCommand.Count >= 1 Then

            If curVWFeaturePCDCommand.Count = 0 Then
              MessageBox.Show("i_ListOfVWFeatureCommands.Count = 0", "ChangeManager_VWFeatureInPCD  - bwAsync_DoWork()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else

              ' Only the first command decides the wrapper type. Later commands in the group are
              ' passed along inside curVWFeaturePCDCommand.
              Dim sndCommand As PCDLRN.Command = curVWFeaturePCDCommand(0)
              ' Some feature have additional Commands and are treated as something else than FeatCmd, AlignCmd and Move
              If sndCommand.IsFeature Then
                ' A feature group is added to both CM_FeatCmds and CM_VWFeatureCommands without a
                ' duplicate check.
                Dim newChangeManagerFeat As New ChangeManager_FeatCmd(curVWFeaturePCDCommand, Me, Me._CM_FeatCmds)
                Me._CM_FeatCmds.Add(newChangeManagerFeat)

                Me._CM_VWFeatureCommands.Add(newChangeManagerFeat)

              ElseIf sndCommand.IsAlignment Then
                ' An alignment wrapper is added to each list only when IndexOf reports it absent,
                ' so a list never receives it twice.
                Dim newChangeManagerAlign As New ChangeManager_AlignCmd(curVWFeaturePCDCommand, Me, Me._CM_AlignCmds)
                If Me._CM_AlignCmds.IndexOf(newChangeManagerAlign) = -1 Then
                  Me._CM_AlignCmds.Add(newChangeManagerAlign)
                End If
                If Me._CM_VWFeatureCommands.IndexOf(newChangeManagerAlign) = -1 Then
                  Me._CM_VWFeatureCommands.Add(newChangeManagerAlign)
                End If

              ElseIf sndCommand.IsMove Then
                ' A move group goes only into CM_VWFeatureCommands, because no collection for
                ' moves exists here.
                Dim newChangeManagerVWFeature_Move As New ChangeManager_Move(curVWFeaturePCDCommand, Me)
                Me._CM_VWFeatureCommands.Add(newChangeManagerVWFeature_Move)
              Else
                ' A group whose first command is not a feature, alignment or move is reported and
                ' skipped; the remaining groups are still processed.
                MessageBox.Show("Not yet supported: " & CType(sndCommand.Type, String), "ChangeManager_VWFeatureInPCD - bwAsync_DoWork()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

              End If
            End If
          End If
        Next curVWFeaturePCDCommand

      Catch ex As Exception
        MessageBox.Show(ex.Message, "bwAsync_DoWork_ChangeManagementVerify", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

    ''' <summary>
    ''' Only a non-Nothing e.Error produces output; the cancelled and success branches take no
    ''' action.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
      Try
        If e.Error IsNot Nothing Then
          MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
        Else

        End If
      Catch ex As Exception
        System.Windows.MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted()", MessageBoxButton.OK, MessageBoxImage.Error)
      End Try
    End Sub

    ''' <summary>
    ''' Subscribed as the progress handler; it takes no action.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

    End Sub

  End Class 'ChangeManager_VWFeatureInPCD

End Namespace
