Option Explicit On
Option Strict Off

Imports System.Windows.Input

Namespace nRelayCommand

    ''' <summary>
    ''' A command whose Execute and CanExecute are delegates, for binding view-model actions to
    ''' buttons and menu items. The execute action takes the command parameter or none; CanExecute
    ''' may look at the parameter or not. Without a CanExecute the command can always execute.
    ''' </summary>
    Public Class RelayCommand
        Implements ICommand

        Private ReadOnly _Execute As Action(Of Object)
        Private ReadOnly _CanExecute As Predicate(Of Object)

        Public Sub New(ByVal execute As Action(Of Object))
            Me.New(execute, CType(Nothing, Predicate(Of Object)))
        End Sub

        Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))
            If execute Is Nothing Then Throw New ArgumentNullException(NameOf(execute))
            _Execute = execute
            _CanExecute = canExecute
        End Sub

        Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Func(Of Boolean))
            Me.New(execute, If(canExecute Is Nothing, Nothing, New Predicate(Of Object)(Function(p) canExecute())))
        End Sub

        Public Sub New(ByVal execute As Action, ByVal canExecute As Func(Of Boolean))
            Me.New(If(execute Is Nothing, Nothing, New Action(Of Object)(Sub(p) execute())), canExecute)
        End Sub

        ''' <summary>Raised when WPF asks the commands to re-evaluate CanExecute.</summary>
        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event

        Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _CanExecute Is Nothing OrElse _CanExecute(parameter)
        End Function

        Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
            _Execute(parameter)
        End Sub

    End Class

End Namespace
