' Wraps single label commands and collects them so that one can be looked up by its command ID.
Imports PCDLRN
Imports System.Windows

Public Class LabelCommand
    Public Property LabelCommand As Command
End Class

Public Class LabelCommands
    Inherits ObjectModel.Collection(Of LabelCommand)

    ''' <summary>
    ''' Returns the first exact, case-sensitive ID match, or Nothing. An entry whose LabelCommand is
    ''' Nothing stops the scan with a warning box and returns Nothing.
    ''' </summary>
    Public Function FindByID(ByVal sID As String) As LabelCommand
        FindByID = Nothing
        Try
            For Each SearchedLabelCommand As LabelCommand In Me
                If String.Equals(SearchedLabelCommand.LabelCommand.ID, sID) = True Then
                    FindByID = SearchedLabelCommand
                    Exit For
                End If
            Next
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "LabelCommands - FindByID()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
End Class
