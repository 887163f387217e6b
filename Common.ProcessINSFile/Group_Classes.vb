' Pairs a group's start and end commands and collects the pairs so that one can be found by its
' start command's ID.
Imports PCDLRN
Imports System.Windows

Public Class GroupCommand
    Public Property GroupStart As Command
    Public Property GroupEnd As Command
End Class

Public Class GroupCommands
    Inherits ObjectModel.Collection(Of GroupCommand)

    ''' <summary>
    ''' Scans in order and returns the first exact, case-sensitive match on GroupStart.ID, or
    ''' Nothing. An entry with no start command stops the scan with a warning box and also yields
    ''' Nothing.
    ''' </summary>
    Public Function FindByID(ByVal sID As String) As GroupCommand
        FindByID = Nothing
        Try
            For Each SearchedGroupCommand As GroupCommand In Me
                If String.Equals(SearchedGroupCommand.GroupStart.ID, sID) = True Then
                    FindByID = SearchedGroupCommand
                    Exit For
                End If
            Next
        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "GroupCommands - FindByID()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
End Class
