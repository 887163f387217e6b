' Tree node for a set of toolkit internal commands that lists them as children when loaded.
' LoadChildren walks the PCDLRN collection from 1 to Count and hands each raw command item to the
' parent command view model's Create_Children, with this node as the parent of the new children.
' Errors during construction or loading are shown in a message box and not rethrown.
Imports System.ComponentModel
Imports System.Windows
Imports Common.PCDCommandsMVVM.ViewModel_TreeView
Imports Common.PCDWrapper

Namespace ViewModel_TreeView

    Public Class ViewModel_PCDStrategies
        Inherits ViewModel_TreeView_Base

        Private ReadOnly _ToolkitInternalCommands As PCDLRN.ToolkitInternalCommands
        Private ReadOnly i_AsyncWorker As System.ComponentModel.BackgroundWorker
        Private ParentView As ViewModel_PCDCommand_Base

        ''' <summary>
        ''' parent is kept in ParentView because child creation is passed on to it; it also goes to
        ''' the base constructor together with True.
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
                ' The collection is indexed from 1, so Count = 3 visits items 1, 2 and 3, and an
                ' empty collection adds no children. Progress is reported with that 1-based index
                ' only when a worker is present.
                For index As Integer = 1 To _ToolkitInternalCommands.Count
                    If i_AsyncWorker IsNot Nothing Then
                        i_AsyncWorker.ReportProgress(index)
                    End If
                    Dim aCommand = _ToolkitInternalCommands.Item(index)
                    Me.ParentView.Create_Children(aCommand, Me, i_AsyncWorker)

                Next


            Catch ex As Exception
                Dim Content As String = $"{NameOf(ViewModel_PCDToolkitInternalCommands)} - {NameOf(LoadChildren)}"
                MessageBox.Show(ex.Message, Content, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Command_ConvertInnerCommands As Common.Helper.nRelayCommand.RelayCommand

        Public ReadOnly Property Command_ConvertInnerCommands() As Common.Helper.nRelayCommand.RelayCommand
            Get
                ' Created on first read and then cached. Its action only writes a trace line, and
                ' its can-execute function returns True.
                If _Command_ConvertInnerCommands Is Nothing Then
                    _Command_ConvertInnerCommands = New Common.Helper.nRelayCommand.RelayCommand(
                        Sub()
                            Dim Content As String = $"{NameOf(ViewModel_PCDToolkitInternalCommands)} - {NameOf(Command_ConvertInnerCommands)}"
                            Try
                                Trace.WriteLine(NameOf(Command_ConvertInnerCommands))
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

End Namespace
