Namespace Global.CSVConverter.ViewmodelHelpers

    ''' <summary>
    ''' Common.Helper's command: the action takes the command parameter, CanExecute asks the predicate.
    ''' </summary>
    Public Class RelayCommand
        Inherits Global.Common.Helper.nRelayCommand.RelayCommand

        Public Sub New(execute As Action(Of Object))
            MyBase.New(execute)
        End Sub

        Public Sub New(execute As Action(Of Object), canExecute As Predicate(Of Object))
            MyBase.New(execute, canExecute)
        End Sub

    End Class

End Namespace
