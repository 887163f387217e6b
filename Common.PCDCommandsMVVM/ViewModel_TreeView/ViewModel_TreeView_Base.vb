' Builds the view-model tree that a WPF TreeView binds to for PCDLRN commands. Create_Children
' takes one command, either a raw PCDLRN.Command or a ClsCommandWrapper, picks a node class from
' its kind flags and toolkit code, and appends the node to a parent's Children. Nodes built with
' lazy loading start with a shared placeholder child, and setting IsExpanded detects it through
' HasDummyChild and calls the overridable LoadChildren. Property changes are raised through
' INotifyPropertyChanged so bindings refresh, and DoEvents lets the UI repaint around blocking
' loads.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports Common.PCDWrapper
Imports Common.PCDWrapper.ClsCommandWrapper
Imports Common.BasisKlassen
Imports System.Windows
Imports Application = System.Windows.Application ' PCDLRN names an Application too
Imports System.Windows.Input

Namespace ViewModel_TreeView
Public Class ViewModel_TreeView_Base
	Implements INotifyPropertyChanged

    ''' <summary>
    ''' Single shared placeholder used as the only child of lazily loaded nodes, so the TreeView
    ''' shows an expander before real children exist. It is built with the parameterless
    ''' constructor, so its own Children is Nothing.
    ''' </summary>
    Private Shared ReadOnly DummyChild As New ViewModel_TreeView_Base
    Public AsyncWorker As BackgroundWorker
    Public StatusbarInfo As ClsStatusBarInfo
    Private _wPCDCmd As ClsCommandWrapper
    Property wPCDCmd As ClsCommandWrapper
        Set(value As ClsCommandWrapper)
            _wPCDCmd = value
        End Set
        Get
            Return _wPCDCmd
        End Get
    End Property


    ''' <summary>
    ''' When this is set, the wrapper overload of Create_Children attaches new nodes under this node
    ''' instead of the parent passed in.
    ''' </summary>
    Private CurrentGroupView As ViewModel_TreeView_Base = Nothing

    ''' <summary>
    ''' Classifies a raw command and appends one node to LocParent.Children. The ElseIf order
    ''' decides the class when several flags are true. For example, a command that is both an
    ''' alignment and a move becomes a ViewModel_PCDAlignment, because IsAlignment is tested first.
    ''' </summary>
    Public Function Create_Children(ByVal Cmd As PCDLRN.Command, ByRef LocParent As ViewModel_TreeView_Base, _AsyncWorker As BackgroundWorker) As Boolean
        Dim bRetval As Boolean = False
        Dim strMethodeName As String = $"{NameOf(ViewModel_TreeView_Base)} - {NameOf(Create_Children)}"
        Try

        AsyncWorker = AsyncWorker
            Dim newNode As ViewModel_PCDCommand_Base = Nothing
            If Cmd.IsModal Then
                newNode = New ViewModel_PCDIsModal(Cmd, LocParent)
            ElseIf Cmd.IsAlignment Then
                newNode = New ViewModel_PCDAlignment(Cmd, LocParent)
            ElseIf Cmd.IsMove Then
                ' Only the type value 150 gets the dedicated move view-model. Every other move
                ' falls back to the base node.
                Select Case Cmd.Type
                    Case CType(150, PCDLRN.OBTYPE)
                        newNode = New ViewModel_PCDMoveCommand(Cmd, LocParent)
                    Case Else
                        newNode = New ViewModel_PCDCommand_Base(Cmd, LocParent)
                End Select
            ElseIf Cmd.IsFeature Then
                newNode = New ViewModel_PCDIsFeature(Cmd, LocParent)
            ElseIf Cmd.IsComment Then
                newNode = New ViewModel_PCDIsComment(Cmd, LocParent)
            ElseIf Cmd.IsDimension Then
                newNode = New ViewModel_PCDIsDimension(Cmd, LocParent)
            ElseIf Cmd.IsFlowControl Then
                newNode = New ViewModel_PCDIsFlowControl(Cmd, LocParent)
            ElseIf Cmd.IsToolkitCommand Then
                ' The toolkit value read with key VWMP selects the node class. For example, VWAC
                ' yields ViewModel_VWPoint. Only the contour-point group receives the background
                ' worker.
                Select Case Cmd.GetToolkitData("VWMP")
                    Case "VWBA", "VWBD", "VWBF", "VWBH", "VWBM", "VWBN", "VWBK", "VWBP" '8 Ok
                        newNode = New ViewModel_VWContourPoint(Cmd, LocParent, _AsyncWorker) 'V_B_62. DeaktiviereKontur
                    Case "VWAA", "VWAC" 'Ok  2
                        newNode = New ViewModel_VWPoint(Cmd, LocParent)
                    Case "VWCA", "VWCB", "VWCD", "VWHA", "VWHB", "VWHD", "VWGA", "VWGB", "VWGD" 'Ok 9
                        newNode = New ViewModel_VWCA(Cmd, LocParent) 'L_U_730. Drehe_Element
                    Case "VWDG", "VWEG", "VWIG", "VWDH", "VWEH", "VWIH", "VWDI", "VWEI", "VWII"       '9
                        newNode = New ViewModel_VWDx(Cmd, LocParent) 'D_S_102. PositioniereElement
                    Case "VWLA", "VWLB", "VWLC", "VWLD", "VWLE", "VWLF", "VWLG"                        '7
                        newNode = New ViewModel_VWLx(Cmd, LocParent)
                    ' Unlisted toolkit codes get a plain node that has one child listing the
                    ' toolkit's internal commands. That child is added before the node itself is
                    ' attached to the tree.
                    Case Else
                        newNode = New ViewModel_PCDCommand_Base(Cmd, LocParent)
                        Dim InternalCommand As New ViewModel_PCDToolkitInternalCommands(Cmd.ToolkitInternalCommands, newNode)
                        newNode.Children.Add(InternalCommand)
                End Select
            Else
                newNode = New ViewModel_PCDCommand_Base(Cmd, LocParent)
            End If
            ' Each new node gets the same StatusbarInfo reference as the node that created it, so
            ' the whole tree reports to one status bar object.
            If Not newNode Is Nothing Then
                newNode.StatusbarInfo = StatusbarInfo
                LocParent.Children.Add(newNode)
            End If
        Catch ex As Exception
            ' Any exception during classification or construction is shown as a warning titled
            ' with the class and method name. In that case nothing is added to the parent and the
            ' call returns normally.
            System.Windows.MessageBox.Show(ex.Message, strMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return bRetval
    End Function
    ''' <summary>
    ''' Same classification for a wrapped command, with three differences: the target parent can be
    ''' redirected through CurrentGroupView, toolkit features get their internal commands attached,
    ''' and one leftover type skips the default constructor.
    ''' </summary>
    Public Function Create_Children(ByVal _wcmd As ClsCommandWrapper, ByRef _LocParent As ViewModel_TreeView_Base, _AsyncWorker As BackgroundWorker) As Boolean
        Dim bRetval As Boolean = False
        Dim strMethodeName As String = $"{NameOf(ViewModel_TreeView_Base)} - {NameOf(Create_Children)}"
        Try
            AsyncWorker = AsyncWorker

            ' IIf returns Object, hence the CType. Both operands are plain fields, so IIf
            ' evaluating both sides has no side effects here.
            Dim LocParent As ViewModel_TreeView_Base = CType(IIf(CurrentGroupView IsNot Nothing, CurrentGroupView, _LocParent), ViewModel_TreeView_Base)
            Dim newNode As ViewModel_PCDCommand_Base = Nothing
            If _wcmd.IsModal Then
                newNode = New ViewModel_PCDIsModal(_wcmd, LocParent)
            ElseIf _wcmd.IsAlignment Then
                newNode = New ViewModel_PCDAlignment(_wcmd, LocParent)
            ElseIf _wcmd.IsMove Then
                Select Case _wcmd.Type
                    Case CType(150, PCDLRN.OBTYPE)
                        newNode = New ViewModel_PCDMoveCommand(_wcmd, LocParent)
                    Case Else
                        newNode = New ViewModel_PCDCommand_Base(_wcmd, LocParent)
                End Select
            ElseIf _wcmd.IsFeature Then
                newNode = New ViewModel_PCDIsFeature(_wcmd, LocParent)
                ' IsFeature is tested before IsToolkitCommand, so a toolkit command that is also a
                ' feature lands here. Its internal commands are attached as a child so they still
                ' appear in the tree.
                If _wcmd.IsToolkitCommand Then
                    Dim InternalCommand As New ViewModel_PCDToolkitInternalCommands(_wcmd.ToolkitInternalCommands, newNode)
                    newNode.Children.Add(InternalCommand)
                End If
            ElseIf _wcmd.IsComment Then
                newNode = New ViewModel_PCDIsComment(_wcmd, LocParent)
            ElseIf _wcmd.IsDimension Then
                newNode = New ViewModel_PCDIsDimension(_wcmd, LocParent)
            ElseIf _wcmd.IsFlowControl Then
                newNode = New ViewModel_PCDIsFlowControl(_wcmd, LocParent)
            ElseIf _wcmd.IsToolkitCommand Then
                Select Case _wcmd.GetToolkitData("VWMP")
                    Case "VWBA", "VWBD", "VWBF", "VWBH", "VWBM", "VWBN", "VWBK", "VWBP" '8 Ok
                        newNode = New ViewModel_VWContourPoint(_wcmd, LocParent, _AsyncWorker) 'V_B_62. DeaktiviereKontur
                    Case "VWAA", "VWAC" 'Ok  2
                        newNode = New ViewModel_VWPoint(_wcmd, LocParent)
                    Case "VWCA", "VWCB", "VWCD", "VWHA", "VWHB", "VWHD", "VWGA", "VWGB", "VWGD" 'Ok 9
                        newNode = New ViewModel_VWCA(_wcmd, LocParent) 'L_U_730. Drehe_Element
                    Case "VWDG", "VWEG", "VWIG", "VWDH", "VWEH", "VWIH", "VWDI", "VWEI", "VWII"       '9
                        newNode = New ViewModel_VWDx(_wcmd, LocParent) 'D_S_102. PositioniereElement
                    Case "VWLA", "VWLB", "VWLC", "VWLD", "VWLE", "VWLF", "VWLG"                        '7
                        newNode = New ViewModel_VWLx(_wcmd, LocParent)
                    Case Else
                        newNode = New ViewModel_PCDCommand_Base(_wcmd, LocParent)
                        Dim InternalCommand As New ViewModel_PCDToolkitInternalCommands(_wcmd.ToolkitInternalCommands, newNode)
                        newNode.Children.Add(InternalCommand)
                End Select
            Else
                ' For commands matching none of the flags, type value 752 passes False as a third
                ' constructor argument. All other types use the two-argument constructor.
                Select Case _wcmd.Type
                    Case CType(752, PCDLRN.OBTYPE)
                        newNode = New ViewModel_PCDCommand_Base(_wcmd, LocParent, False)
                    Case Else
                        newNode = New ViewModel_PCDCommand_Base(_wcmd, LocParent)
                End Select
            End If
            If Not newNode Is Nothing Then
                newNode.StatusbarInfo = StatusbarInfo
                LocParent.Children.Add(newNode)
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, strMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return bRetval
    End Function
    Public ReadOnly Property HasDummyChild As Boolean
        Get
            ' The If operator short-circuits, so the placeholder itself, whose Children is
            ' Nothing, reports False. A node holding only DummyChild gives Count = 1 and a
            ' reference match, so it reports True. A node with one real child reports False.
            Return If(Children Is Nothing, False, Children.Count = 1 AndAlso Children(0) Is DummyChild)
        End Get
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            If value <> _isExpanded Then
                _isExpanded = value
            End If
            ' This check runs on every set, whether or not the value changed, so collapsing a node
            ' that still holds the placeholder also triggers loading.
            If Me.HasDummyChild Then
                ' The cursor is switched and DoEvents is called before the blocking LoadChildren,
                ' so the wait cursor is actually rendered. The second DoEvents renders the arrow
                ' again afterwards.
                Application.Current.MainWindow.Cursor = Cursors.Wait
                DoEvents()
                LoadChildren()
                Application.Current.MainWindow.Cursor = Cursors.Arrow
                DoEvents()
            End If
            ' The event is raised on every set, even when the value is unchanged.
            OnPropertyChanged("IsExpanded")
        End Set
    End Property
    Private _isSelected As Boolean
    Public Property IsSelected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            If value <> _isSelected Then
                _isSelected = value
            End If
            OnPropertyChanged("IsSelected")
        End Set
    End Property
    ''' <summary>
    ''' Does nothing in the base class. If an override leaves DummyChild in place, HasDummyChild
    ''' stays True and every later IsExpanded set calls LoadChildren again.
    ''' </summary>
    Protected Overridable Sub LoadChildren()
    End Sub
    ''' <summary>
    ''' Read-only after construction; the collection itself is mutated in place, and
    ''' ObservableCollection notifies the TreeView of adds.
    ''' </summary>
    Private ReadOnly _children As ObservableCollection(Of ViewModel_TreeView_Base)
    Public Overridable ReadOnly Property Children() As ObservableCollection(Of ViewModel_TreeView_Base)
        Get
            Return _children
        End Get
    End Property
    Private ReadOnly _parent As ViewModel_TreeView_Base
    Public ReadOnly Property Parent() As ViewModel_TreeView_Base
        Get
            Return _parent
        End Get
    End Property
    Private _Image As ImageSource
    Public Property Image() As ImageSource
        Get
            Return _Image
        End Get
        Set(value As ImageSource)
            _Image = value
            OnPropertyChanged("Image")
        End Set
    End Property
    Private _SelectedObject As ViewModel_TreeView_Base
    Public Property SelectedObject() As ViewModel_TreeView_Base
        Get
            Return _SelectedObject
        End Get
        Set(ByVal value As ViewModel_TreeView_Base)
            _SelectedObject = value
            OnPropertyChanged("SelectedObject")
        End Set
    End Property
    Public Shared Sub DoEvents()
        ' Runs a nested dispatcher loop until a Background-priority callback clears Continue. All
        ' queued work of higher priority, such as rendering and input, is processed first, and
        ' then PushFrame returns.
        Dim f As New Threading.DispatcherFrame()
        Threading.Dispatcher.CurrentDispatcher.BeginInvoke(Threading.DispatcherPriority.Background, New Threading.DispatcherOperationCallback(
        Function(parameter)
            DirectCast(parameter, Threading.DispatcherFrame).Continue = False
            Return Nothing
        End Function), f)
        Threading.Dispatcher.PushFrame(f)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Property names are passed as literal strings, so they must match the property names exactly
    ''' for WPF bindings to update.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Used only for the shared placeholder. It leaves _children and _parent as Nothing.
    ''' </summary>
    Protected Sub New()
    End Sub
    ''' <summary>
    ''' Every real node gets its own empty collection. With lazyLoadChildren set, the node starts
    ''' with exactly one placeholder child, which makes HasDummyChild True until LoadChildren
    ''' replaces it.
    ''' </summary>
    Protected Sub New(ByVal parent As ViewModel_TreeView_Base, ByVal lazyLoadChildren As Boolean)
        _parent = parent
        _children = New ObservableCollection(Of ViewModel_TreeView_Base)()
        If (lazyLoadChildren) Then _children.Add(DummyChild)
    End Sub

End Class
End Namespace
