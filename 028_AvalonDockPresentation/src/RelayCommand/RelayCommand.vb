Imports System.Windows.Input

Namespace RelayCommand

    ''' <summary>
    ''' A command that calls the given action with the command parameter; CanExecute asks the
    ''' optional function, and WPF's CommandManager tells the bindings when to ask again.
    ''' </summary>
    Public Class RelayCommand(Of T)
        Implements ICommand

        Private ReadOnly mExecute As Action(Of T)
        Private ReadOnly mCanExecute As Func(Of Boolean)

        Public Sub New(execute As Action(Of T))
            Me.New(execute, Nothing)
        End Sub

        Public Sub New(execute As Action(Of T), canExecute As Func(Of Boolean))
            mExecute = execute
            mCanExecute = canExecute
        End Sub

        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
                CommandManager.InvalidateRequerySuggested()
            End RaiseEvent
        End Event

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            If mCanExecute Is Nothing Then Return True
            Return mCanExecute()
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            mExecute(CType(parameter, T))
        End Sub

    End Class

End Namespace
