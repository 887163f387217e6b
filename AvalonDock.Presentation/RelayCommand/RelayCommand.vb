Namespace RelayCommand

    ''' <summary>
    ''' Common.Helper's command with an action that takes the command parameter as T; CanExecute
    ''' asks the optional function.
    ''' </summary>
    Public Class RelayCommand(Of T)
        Inherits Global.Common.Helper.nRelayCommand.RelayCommand

        Public Sub New(execute As Action(Of T))
            Me.New(execute, Nothing)
        End Sub

        Public Sub New(execute As Action(Of T), canExecute As Func(Of Boolean))
            MyBase.New(Sub(parameter) execute(CType(parameter, T)), canExecute)
        End Sub

    End Class

End Namespace
