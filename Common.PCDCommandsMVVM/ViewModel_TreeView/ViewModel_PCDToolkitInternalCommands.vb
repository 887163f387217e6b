' Tree node for a command's toolkit internal commands, plus three leaf node types that each hold
' one coordinate. LoadChildren wraps each collection item in a ClsCommandWrapper and asks the
' parent command view model to build the child node. Command_ConvertInnerCommands lets the UI ask
' the grandparent ViewModel_PCDCommands to convert a chosen node into inner commands. The
' coordinate leaves pass False to the base constructor and store a plain Double.
Imports System.ComponentModel
Imports System.Windows
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper

Namespace ViewModel_TreeView


    Public Class ViewModel_PCDToolkitInternalCommands
        Inherits ViewModel_TreeView_Base

        Private ReadOnly i_AsyncWorker As System.ComponentModel.BackgroundWorker
        Private ParentView As ViewModel_PCDCommand_Base
        Private ReadOnly _ToolkitInternalCommands As PCDLRN.ToolkitInternalCommands

        ''' <summary>
        ''' parent is kept in ParentView because LoadChildren and the convert command both reach
        ''' through it.
        ''' </summary>
        Sub New(ByVal LocToolkitInternalCommands As PCDLRN.ToolkitInternalCommands, ByRef parent As ViewModel_PCDCommand_Base)
            MyBase.New(parent, True)
            Try
                _ToolkitInternalCommands = LocToolkitInternalCommands
                ParentView = parent
            Catch ex As Exception
                Dim Content As String = $"{NameOf(ViewModel_PCDToolkitInternalCommands)} - Sub New()"
                MessageBox.Show(ex.Message, Content, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Protected Overrides Sub LoadChildren()
            Try
                If Me.HasDummyChild Then
                    Children.Clear()
                End If
                ' Items are 1-based, so Count = 2 visits Item(1) and Item(2). Each item is wrapped
                ' with Nothing as the second ClsCommandWrapper argument, and Create_Children
                ' receives this node as parent along with the worker, which may be Nothing.
                For index As Integer = 1 To _ToolkitInternalCommands.Count
                    If i_AsyncWorker IsNot Nothing Then
                        i_AsyncWorker.ReportProgress(index)
                    End If
                    Dim aCommand = _ToolkitInternalCommands.Item(index)
                    Dim aClsCommmand As New ClsCommandWrapper(aCommand, Nothing)
                    Me.ParentView.Create_Children(aClsCommmand, Me, i_AsyncWorker)

                Next


            Catch ex As Exception
                Dim Content As String = $"{NameOf(ViewModel_PCDToolkitInternalCommands)} - {NameOf(LoadChildren)}"
                MessageBox.Show(ex.Message, Content, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Gives outside code the same collection object that LoadChildren walks.
        ''' </summary>
        Public ReadOnly Property ToolkitInternalCommands() As PCDLRN.ToolkitInternalCommands
            Get
                Return _ToolkitInternalCommands
            End Get
        End Property

        Protected _Command_ConvertInnerCommands As Common.Helper.nRelayCommand.RelayCommand
        Public ReadOnly Property Command_ConvertInnerCommands() As Common.Helper.nRelayCommand.RelayCommand
            Get
                ' Built once on first read and reused afterwards. CanExecute returns True, so the
                ' checks inside the action decide whether anything happens.
                If _Command_ConvertInnerCommands Is Nothing Then
                    _Command_ConvertInnerCommands = New Common.Helper.nRelayCommand.RelayCommand(
                        Sub(parameter)
                            Dim Content As String = $"{NameOf(ViewModel_PCDToolkitInternalCommands)} - {NameOf(Command_ConvertInnerCommands)}"
                            Try
                                ' A missing parameter, or one that is not a toolkit node, ends the
                                ' action without any message.
                                If parameter Is Nothing Then Return
                                Dim toolkitNode As ViewModel_PCDToolkitInternalCommands = TryCast(parameter, ViewModel_PCDToolkitInternalCommands)
                                If toolkitNode Is Nothing Then Return

                                Trace.WriteLine(Content)

                                Dim aBasePCDCommand = ParentView.StatusbarInfo.AnyKindOfObject

                                ' Conversion is handled two levels up; if the grandparent is not a
                                ' ViewModel_PCDCommands, the action returns without converting.
                                ' The node passed in as parameter is the one converted, which need
                                ' not be Me.
                                Dim aParent As ViewModel_PCDCommands = TryCast(Me.Parent.Parent, ViewModel_PCDCommands)
                                If aParent Is Nothing Then Return
                                aParent.ConvertToInnerCommands_FromBackgroundWorker(toolkitNode)

                            Catch ex As Exception
                                MessageBox.Show(ex.Message, Content, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            End Try
                        End Sub,
                        Function()
                            'if command can always execute
                            Return True
                        End Function)
                End If
                Return _Command_ConvertInnerCommands
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Leaf node holding one coordinate value fixed at construction; it passes False to the base
    ''' constructor, where the expandable nodes above pass True.
    ''' </summary>
    Public Class ViewModel_Property_X
        Inherits ViewModel_TreeView_Base

        Private ReadOnly _X As Double

        Public Sub New(X As Double, parent As ViewModel_TreeView_Base)
            MyBase.New(parent, False)
            _X = X
        End Sub

        Public ReadOnly Property X() As Double
            Get
                Return _X
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same shape as ViewModel_Property_X, for the Y coordinate.
    ''' </summary>
    Public Class ViewModel_Property_Y
        Inherits ViewModel_TreeView_Base

        Private ReadOnly _Y As Double

        Public Sub New(Y As Double, parent As ViewModel_TreeView_Base)
            MyBase.New(parent, False)
            _Y = Y
        End Sub

        Public ReadOnly Property Y() As Double
            Get
                Return _Y
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same shape as ViewModel_Property_X, for the Z coordinate.
    ''' </summary>
    Public Class ViewModel_Property_Z
        Inherits ViewModel_TreeView_Base

        Private ReadOnly _Z As Double

        Public Sub New(Z As Double, parent As ViewModel_TreeView_Base)
            MyBase.New(parent, False)
            _Z = Z
        End Sub

        Public ReadOnly Property Z() As Double
            Get
                Return _Z
            End Get
        End Property

    End Class
End Namespace
